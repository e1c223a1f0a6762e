''' <summary>
''' A new design-mode project made from the start page: the design dialog's indoor units, systems
''' and outdoor units, as a user builds them, and the piping that puts them on the page.
''' </summary>
<Collection("program")>
Public Class DesignModeTests
    Implements IDisposable

    Private ReadOnly _program As ProgramUnderTest
    Private ReadOnly _polls As New List(Of Threading.Timer)

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    ''' <summary>A control of a form by its designer name.</summary>
    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        For Each child As Control In parent.Controls
            Dim found As T = If(TypeOf child Is T AndAlso child.Name = name, DirectCast(child, T), Find(Of T)(child, name))
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Runs action once, on the UI thread, when ready gives a form (a timer polls, as some dialogs never idle).</summary>
    Private Sub WhenReady(Of T)(ready As Func(Of T), action As Action(Of T))
        Dim done As Boolean = False
        Dim poll As Threading.Timer = Nothing
        poll = New Threading.Timer(
            Sub(state)
                If done OrElse Not _program.Window.IsHandleCreated Then Return
                _program.Window.BeginInvoke(New MethodInvoker(
                    Sub()
                        If done Then Return
                        Dim found = ready()
                        If found Is Nothing Then Return
                        done = True
                        poll.Dispose()
                        action(found)
                    End Sub))
            End Sub, Nothing, 50, 50)
        _polls.Add(poll)
    End Sub

    ''' <summary>Runs action once on the first visible form of type T.</summary>
    Private Sub WhenShown(Of T As Form)(action As Action(Of T))
        WhenReady(Function() Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible), action)
    End Sub

    ''' <summary>Runs action on form once no dialog it owns is shown any more.</summary>
    Private Sub WhenOnTop(Of T As Form)(form As T, action As Action(Of T))
        WhenReady(Function() If(Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Visible AndAlso f.Owner Is form), Nothing, form), action)
    End Sub

    ''' <summary>Closes the project the test made, without saving.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each poll In _polls
            poll.Dispose()
        Next
        If _program.Window.ActiveDocument Is Nothing Then Return
        Dim handler As EventHandler = Sub(sender, e)
                                          For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm").ToList()
                                              For Each b In box.Controls.OfType(Of Button)().Where(Function(x) x.Text.Replace("&", "") = "No").ToList()
                                                  b.PerformClick()
                                              Next
                                          Next
                                      End Sub
        AddHandler Application.Idle, handler
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_appMenu_Close").PerformClick()
        RemoveHandler Application.Idle, handler
    End Sub

    ''' <summary>A new design-mode project from the start page: New Project confirmed, then design runs on the design dialog.</summary>
    Private Sub NewDesignProject(design As Action(Of DesignDialog))
        WhenShown(Of FileProperty)(Sub(d) Find(Of Button)(d, "_okButton").PerformClick())
        WhenShown(Of DesignDialog)(design)
        Dim link = _program.Control(Of LinkLabel)("_startDesignModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0), MouseButtons.Left))
    End Sub

    ''' <summary>New on the indoor unit tab: the first type (it brings its first model), OK; then runs on the dialog.</summary>
    Private Sub NewIndoorUnit(design As DesignDialog, [then] As Action(Of DesignDialog))
        WhenShown(Of IndoorUnitProperty)(Sub(iu)
                                             Find(Of ComboBox)(iu, "_typeComboBox").SelectedIndex = 0
                                             Find(Of Button)(iu, "_okButton").PerformClick()
                                             WhenOnTop(design, [then])
                                         End Sub)
        Find(Of TabControl)(design, "_mainTabControl").SelectedIndex = 0
        Find(Of Button)(design, "_newButton").PerformClick()
    End Sub

    ''' <summary>New on the combination tab: the first system type, OK, then OK or Cancel in the outdoor unit dialog; then runs on the dialog.</summary>
    Private Sub NewSystem(design As DesignDialog, outdoorUnitButton As String, [then] As Action(Of DesignDialog))
        WhenShown(Of SelectDesignSystemDialog)(
            Sub(sys)
                WhenShown(Of OutdoorUnitProperty)(Sub(ou)
                                                      Find(Of Button)(ou, outdoorUnitButton).PerformClick()
                                                      WhenOnTop(design, [then])
                                                  End Sub)
                Find(Of Button)(sys, "_okButton").PerformClick()
            End Sub)
        Find(Of TabControl)(design, "_mainTabControl").SelectedIndex = 1
        Find(Of Button)(design, "_newButton").PerformClick()
    End Sub

    Private Shared Function SystemNodes(design As DesignDialog) As TreeNodeCollection
        Return Find(Of TreeView)(design, "_comboTree").Nodes(0).Nodes
    End Function

    <Fact>
    Public Sub NewDesignProjectBuildsASystemWithItsUnitsOnThePage()
        Dim tree As String() = Nothing
        NewDesignProject(
            Sub(design)
                NewIndoorUnit(design, Sub(d1) NewSystem(design, "_okButton",
                    Sub(d2)
                        ' The unit, still in no system, goes into the new system, and Piping Schematic ends the dialog.
                        Find(Of TreeView)(design, "_comboTree").SelectedNode = SystemNodes(design)(0)
                        Dim grid = Find(Of C1.Win.C1FlexGrid.C1FlexGrid)(design, "_comboIuGrid")
                        grid.Select(grid.Rows.Fixed, 1)
                        Find(Of Button)(design, "_addButton").PerformClick()
                        tree = SystemNodes(design).Cast(Of TreeNode)().Select(Function(n) n.Text & ":" & String.Join(",", n.Nodes.Cast(Of TreeNode)().Select(Function(c) c.Text.Trim()))).ToArray()
                        Find(Of Button)(design, "_pipingButton").PerformClick()
                    End Sub))
            End Sub)

        Assert.Equal({"System 1 - OU-V080:IU-C028"}, tree)
        Dim ts = _program.Window.ActiveDocument.ActiveSystem
        Assert.Equal("System 1", ts.Text)
        Dim ou = Assert.Single(ts.OutdoorUnits.Cast(Of OutdoorUnit)())
        Dim iu = Assert.Single(ts.IndoorUnits.Cast(Of IndoorUnit)())
        Assert.Contains(ou.Shape, ts.SdoPage.Shapes.Cast(Of Object)())
        Assert.Contains(iu.Shape, ts.SdoPage.Shapes.Cast(Of Object)())
        ' The piping joins the indoor unit to the outdoor unit.
        Assert.IsType(Of Tube)(Assert.Single(iu.InItems))
        Assert.Same(ou, Assert.Single(ts.MainTube.InItems))
    End Sub
    <Fact>
    Public Sub CombinationTabWaitsForAnIndoorUnit()
        Dim message As String = Nothing
        Dim tabAfter As Integer = -1
        NewDesignProject(
            Sub(design)
                WhenReady(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm"),
                          Sub(box)
                              message = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box))
                              box.Controls.OfType(Of Button)().First().PerformClick()
                              WhenOnTop(design, Sub(d)
                                                    tabAfter = Find(Of TabControl)(design, "_mainTabControl").SelectedIndex
                                                    design.Close()
                                                End Sub)
                          End Sub)
                Find(Of TabControl)(design, "_mainTabControl").SelectedIndex = 1
            End Sub)
        Assert.Equal(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0061M0004"), message)
        Assert.Equal(0, tabAfter)
    End Sub

    <Fact>
    Public Sub CancellingTheOutdoorUnitOfASecondSystemDropsThatSystem()
        Dim systems As String() = Nothing
        NewDesignProject(
            Sub(design)
                NewIndoorUnit(design, Sub(d0) NewSystem(design, "_okButton", Sub(d1) NewSystem(design, "_cancelButton",
                    Sub(d2)
                        systems = SystemNodes(design).Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
                        design.Close()
                    End Sub)))
            End Sub)
        ' The first New fills the project's empty System 1; the second makes a new system, gone again on Cancel.
        Assert.Equal({"System 1 - OU-V080"}, systems)
        Assert.Null(_program.Window.ActiveDocument)
    End Sub
End Class
