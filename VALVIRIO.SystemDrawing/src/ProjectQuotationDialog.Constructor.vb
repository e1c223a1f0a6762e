' Builds the project quotation dialog from the active document: it reads the unit and currency
' settings, sets up four item grids with matching number formats, then loads item data and fills
' the dialog. The setup order matters: each grid is initialized before its columns get formats,
' and item data is gathered before LoadData runs. Two handlers then control editing: one blocks
' edits on some grid rows, the other enables the add and remove buttons only on the custom item
' tab.
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class ProjectQuotationDialog
    Inherits DialogBase

#Region "Controls"
#End Region

#Region "Fields"
    ''' <summary>
    ''' Numeric format strings built once in the constructor and assigned to grid columns, so all
    ''' grids show values with the same precision.
    ''' </summary>
    Private _priceFormat As String = ""
    Private _lengthFormat As String = ""
    Private _weightFormat As String = ""
    Private _diameterFormat As String = ""
    Private _scrollBarWidth As Integer = 0
    ''' <summary>
    ''' Number of decimals for currency, taken from the document's unit settings.
    ''' </summary>
    Private _currencyDecimal As Integer = 0
    Private _lengthUnit As GlobalModule.PhysicalUnit = GlobalModule.PhysicalUnit.None
    ''' <summary>
    ''' Holds "feet" or "m" for the length unit; it stays empty for any other unit.
    ''' </summary>
    Private _captionUnitText As String = ""
    Private _preMarkUp As Decimal = 0
#End Region

#Region "Constructors"
    Public Sub New(ByVal root As IDialogArgs)
        MyBase.New(root)
        _root = root
        _document = _root.ActiveDocument

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' TFS #2792 : Refine Quotation dialog, ComboBox no longer partially hidden.
        _scrollBarWidth = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth

        initializeWindow(Me)

        'Set form title
        Dim title As String
        title = getString("D0050F0000")
        Me.Text = title

        ' Add any initialization after the InitializeComponent() call.
        _lengthUnit = _document.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Length)
        ' Suffix appended only to the length format of pipe column 4; for units other than feet or
        ' meter nothing is appended.
        Dim captionUnitText As String = ""
        Select Case _lengthUnit
            Case GlobalModule.PhysicalUnit.Feet
                captionUnitText = "\'"       ' C1 required this octal string to represent '
                _captionUnitText = "feet"
            Case GlobalModule.PhysicalUnit.Meter
                captionUnitText = "m"
                _captionUnitText = captionUnitText
        End Select

        InitializeGrid(_componentsGrid)
        InitializeGrid(_pipeGrid)
        InitializeGrid(_refrigerantGrid)
        InitializeGrid(_customGrid)

        _quotationData = _document.Properties.QuotationData

        ' Set currency unit
        Dim currencyUnit As String = _document.UnitSetting.CurrencyUnitText
        _currencyUnitLabel.Text = currencyUnit
        _currencyUnitLabel.Width = 15

        _currencyDecimal = _document.UnitSetting.CurrencyDecimal

        ' With 2 currency decimals this gives "#,0.00"; with 0 it gives "#,0." because StrDup
        ' returns an empty string.
        _priceFormat = "#,0." & StrDup(_currencyDecimal, "0")

        ' Fixed precisions: lengths show two decimals, weights three and diameters one, whatever
        ' the currency setting.
        _lengthFormat = "#,0." & StrDup(2, "0")
        _weightFormat = "#,0." & StrDup(3, "0")
        _diameterFormat = "#,0." & StrDup(1, "0")

        _componentsGrid.Cols(4).Format = _priceFormat
        _componentsGrid.Cols(5).Format = _priceFormat

        _pipeGrid.Cols(0).Format = _diameterFormat
        _pipeGrid.Cols(1).Format = _lengthFormat
        _pipeGrid.Cols(2).Format = _lengthFormat
        _pipeGrid.Cols(3).Format = _lengthFormat
        _pipeGrid.Cols(4).Format = _lengthFormat & captionUnitText
        _pipeGrid.Cols(5).Format = _priceFormat
        _pipeGrid.Cols(6).Format = _priceFormat

        _refrigerantGrid.Cols(3).Format = _weightFormat
        ' The += appends the refrigerant density unit text in parentheses to the caption already
        ' set on the column.
        _refrigerantGrid.Cols(3).Caption += "(" + _document.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.RefrigerantDensity, False) + ")"
        _refrigerantGrid.Cols(4).Format = _priceFormat
        _refrigerantGrid.Cols(5).Format = _priceFormat

        _customGrid.Cols(2).Format = _priceFormat
        _customGrid.Cols(3).Format = _priceFormat

        'Display index for mark up numeric ud in textbox. The format of the value inside text box in editing mode [DEFECT: #2803]
        AddHandler _markupNumericUpDown.Leave, AddressOf NumericUD_Leave

        ' High DPI setup runs after the column formats and captions are assigned.
        VALVIRIO.SystemDrawing.Model.HighDpiInitialize.InitFlexGrid(_componentsGrid)

        VALVIRIO.SystemDrawing.Model.HighDpiInitialize.InitFlexGrid(_pipeGrid)

        VALVIRIO.SystemDrawing.Model.HighDpiInitialize.InitFlexGrid(_refrigerantGrid)

        VALVIRIO.SystemDrawing.Model.HighDpiInitialize.InitFlexGrid(_customGrid)

        InitializeComboBox()

        ' Get item data
        GetComponentsItemDatas()
        GetPipeItemDatas()
        GetRefrigerantItemDatas()
        GetCustomItemDatas()

        ' LoadData runs after all four item lists have been gathered.
        LoadData()

        AfterEditTab(Nothing)

        'Disable add button and delete button
        _addButton.Enabled = False
        _removeSelectedItemButton.Enabled = False

    End Sub

    Private Sub Grid_BeforeEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles _componentsGrid.BeforeEdit, _customGrid.BeforeEdit, _pipeGrid.BeforeEdit, _refrigerantGrid.BeforeEdit
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        ' Node rows are group rows and can never be edited; a sender that is not a grid also
        ' cancels the edit.
        If grid Is Nothing OrElse grid.Rows(e.Row).IsNode Then
            e.Cancel = True
            Return
        End If
        If grid.Equals(_refrigerantGrid) Then
            ' A refrigerant row with nothing in column 5, a price column, stays read-only.
            If _refrigerantGrid.Rows(e.Row)(5) Is Nothing Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub QuotationTabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _quotationTabControl.SelectedIndexChanged
        If _quotationTabControl.SelectedTab.Equals(_customItemTabPage) Then
            _addButton.Enabled = True
            _removeSelectedItemButton.Enabled = True
        Else
            _addButton.Enabled = False
            _removeSelectedItemButton.Enabled = False
        End If
    End Sub

#End Region

End Class
