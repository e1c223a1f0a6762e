''' <summary>
''' IMS selection: a new drag and drop project of product IMS, its combination chosen in IMS_Selection
''' and drawn on the system page; the tool box's IMS link opens the dialog again; System Properties keep it.
''' </summary>
<Collection("program")>
Public Class ImsSelectionTests
    Implements IDisposable
    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    ''' <summary>Closes the project the test made, without saving.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _program.CloseProject()
    End Sub

    ''' <summary>Picks combination <paramref name="index"/> in the next IMS_Selection, notes what each indoor position offers and presses OK.</summary>
    Private Shared Sub ChooseCombination(index As Integer, offered As List(Of String()))
        ProgramUnderTest.WhenShown(Of IMS_Selection)(
            Sub(dialog)
                ProgramUnderTest.Field(Of ComboBox)(dialog, "_combinationComboBox").SelectedIndex = index
                For pos = 1 To 5
                    Dim cb = ProgramUnderTest.Field(Of ComboBox)(dialog, "_indoorUnitComboBox" & pos)
                    If cb.Enabled Then offered.Add(cb.Items.Cast(Of String)().ToArray())
                Next
                ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
            End Sub)
    End Sub

    Private Function ActiveSystem() As TubingSystem
        Return _program.Control(Of TubingSystem)("_activeSystem")
    End Function

    ''' <summary>The model names of the system's units that have a shape on its page.</summary>
    Private Function DrawnUnits() As String()
        Dim ts = ActiveSystem()
        Dim shapes = ts.SdoPage.Shapes.Cast(Of Belnedex.DrawingObjects.SdoShape)().ToList()
        Return ts.OutdoorUnits.Cast(Of OutdoorUnit)().Where(Function(u) shapes.Contains(u.Shape)).Select(Function(u) u.Master.ModelName).Concat(
               ts.IndoorUnits.Cast(Of IndoorUnit)().Where(Function(u) shapes.Contains(u.Shape)).Select(Function(u) u.Master(False).ModelName)).ToArray()
    End Function

    <Fact>
    Public Sub DragAndDropStartWithImsDrawsTheChosenCombinationAndTheImsLinkChangesIt()
        Dim offered As New List(Of String())
        ProgramUnderTest.WhenShown(Of FileProperty)(
            Sub(dialog)
                ProgramUnderTest.Field(Of ComboBox)(dialog, "_productComboBox").SelectedItem = GlobalModule.ProductEnum.MultiSplit
                ChooseCombination(0, offered)
                ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
            End Sub)
        ProgramUnderTest.Raise(_program.Control(Of LinkLabel)("_startDragAndDropModeLinkLabel"), "OnLinkClicked",
                               New LinkLabelLinkClickedEventArgs(_program.Control(Of LinkLabel)("_startDragAndDropModeLinkLabel").Links(0), MouseButtons.Left))

        Assert.True(ActiveSystem().IsIMS)
        Assert.Equal({"OU-M080", "IU-MC028", "IU-MC036"}, DrawnUnits())
        Assert.True(ActiveSystem().Tubes.Count >= 2, "the combination is piped")
        Assert.True(_program.Control(Of Button)("_callIMSButton").Visible)
        ' The outdoor unit's capacity is corrected for pipe length by the pipe-length formula (the
        ' outdoor-temperature one left 1.35 % of the rating).
        ActiveSystem().Calculation()
        Assert.InRange(ActiveSystem().CorrectedOUCapacityCool, ActiveSystem().IMSCombination.CoolCapacity * 0.9D, ActiveSystem().IMSCombination.CoolCapacity * 1.1D)
        Assert.InRange(ActiveSystem().CorrectedOUCapacityHeat, ActiveSystem().IMSCombination.HeatCapacity * 0.9D, ActiveSystem().IMSCombination.HeatCapacity * 1.1D)

        ' Position B of "28 + 28 + 36" is limited to the ducted unit; position A offers every unit of its rank.
        offered.Clear()
        ChooseCombination(1, offered)
        ProgramUnderTest.Raise(_program.Control(Of Label)("_IMSLabel"), "OnClick", EventArgs.Empty)

        Assert.Equal({"IU-MC028", "IU-MD028"}, offered(0))
        Assert.Equal({"IU-MD028"}, offered(1))
        Assert.Equal({"OU-M080", "IU-MC028", "IU-MD028", "IU-MC036"}, DrawnUnits())
        Assert.Equal(4, ActiveSystem().SdoPage.Shapes.Cast(Of Belnedex.DrawingObjects.SdoShape)().Count(Function(s) TypeOf s.Tag Is IndoorUnit OrElse TypeOf s.Tag Is OutdoorUnit))

        ' System Properties of the IMS system end their loading (they ended with the system-loading
        ' flag set, which keeps the dialog's change handlers off), and OK keeps the system as it is.
        Dim loading As Boolean = True
        ProgramUnderTest.WhenShown(Of FileProperty)(
            Sub(dialog)
                loading = ProgramUnderTest.Field(Of Boolean)(dialog, "_systemLoading")
                ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
            End Sub)
        _program.Control(Of C1.Win.C1Ribbon.RibbonButton)("_systemRibbonButton").PerformClick()
        Assert.False(loading)
        Assert.True(ActiveSystem().IsIMS)
        Assert.Equal({"OU-M080", "IU-MC028", "IU-MD028", "IU-MC036"}, DrawnUnits())
    End Sub

    <Fact>
    Public Sub CancellingImsSelectionKeepsTheProjectDialogOpenWithNoUnits()
        Dim reopened As FileProperty = Nothing
        Dim cancel As Timer = Nothing
        ProgramUnderTest.WhenShown(Of FileProperty)(
            Sub(dialog)
                ProgramUnderTest.Field(Of ComboBox)(dialog, "_productComboBox").SelectedItem = GlobalModule.ProductEnum.MultiSplit
                ProgramUnderTest.WhenShown(Of IMS_Selection)(Sub(selection) ProgramUnderTest.Field(Of Button)(selection, "_cancelButton").PerformClick())
                ProgramUnderTest.Field(Of Button)(dialog, "_okButton").PerformClick()
                ' Still open once IMS_Selection is gone and the OK click is done: its own Cancel, a click of its own, ends the start.
                cancel = ProgramUnderTest.WhenShown(Function(f) f Is dialog,
                                                    Sub(f)
                                                        reopened = dialog
                                                        ProgramUnderTest.Field(Of Button)(dialog, "_cancelButton").PerformClick()
                                                    End Sub)
            End Sub)
        ProgramUnderTest.Raise(_program.Control(Of LinkLabel)("_startDragAndDropModeLinkLabel"), "OnLinkClicked",
                               New LinkLabelLinkClickedEventArgs(_program.Control(Of LinkLabel)("_startDragAndDropModeLinkLabel").Links(0), MouseButtons.Left))

        cancel.Dispose()
        Assert.NotNull(reopened)
        Assert.True(ActiveSystem() Is Nothing OrElse ActiveSystem().IndoorUnits.Count = 0)
    End Sub

End Class
