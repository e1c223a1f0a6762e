''' <summary>
''' Starts a new quotation from the main window's link and answers the dialogs it opens through
''' WhenShown handlers. The handler for the indoor unit selection dialog copies its grid's
''' fixed-column count, the image and PMV headers and the capacity cells of the totals and outdoor
''' unit grids into locals, then cancels. The asserts after the click check those copies.
''' </summary>
<Collection("program")>
Public Class GridLayoutTests
    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    <Fact>
    Public Sub SelectIndoorUnitDialogOfANewQuotationOpensWithItsGridLayout()
        ' These starting values stay if the selection dialog never appears, so the asserts then
        ' fail rather than pass on defaults.
        Dim fixedColumns As Integer = -1
        Dim imageHeader As Object = Nothing, pmvHeader As Object = Nothing
        Dim units As New List(Of Object)
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog) CType(dialog.Controls.Find("_okButton", True)(0), Button).PerformClick())
        ProgramUnderTest.WhenShown(Of SelectIndoorUnitDialog)(
            Sub(dialog)
                Dim grid = CType(dialog.Controls.Find("_indoorunitsC1FlexGrid", True)(0), C1.Win.C1FlexGrid.C1FlexGrid)
                fixedColumns = grid.Cols.Fixed
                imageHeader = grid(0, SelectIndoorUnitDialog.ColKeys.Image)
                pmvHeader = grid(1, SelectIndoorUnitDialog.ColKeys.PMV)
                ' The capacity totals are headed by the capacity unit.
                units.Add(ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_totalC1FlexGrid")(1, 2))
                units.Add(ProgramUnderTest.Field(Of C1.Win.C1FlexGrid.C1FlexGrid)(dialog, "_outdoorunitC1FlexGrid")(1, 2))
                dialog.DialogResult = DialogResult.Cancel
            End Sub)
        Dim link = _program.Control(Of LinkLabel)("_startQuotationModeLinkLabel")
        ' The WhenShown handlers above run during this raised click.
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
        Assert.Equal(1, fixedColumns)
        Assert.Equal(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0029F0022"), imageHeader)
        Assert.Equal("PMV", pmvHeader)
        Dim kW = UnitSetting.PhysicalUnitText(PhysicalUnit.kW)
        ' The totals cell is added before the outdoor unit cell, so both entries must read the kW
        ' text in that order.
        Assert.Equal({kW, kW}, units)
    End Sub
End Class
