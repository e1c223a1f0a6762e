' Runs a form for keeping the collection of client companies and their location sites, with import
' from and export to an .xlsx workbook. The company grid on the left holds each ClientData object
' in its key column, and the location grid holds each site's UserLocale object the same way. The
' text boxes mirror whichever company row is selected. Editing a control marks the form unsaved
' through handlers that are detached while the code fills controls itself, and are attached again
' afterwards. Saving, importing and deleting write straight into the ClientDatas object taken from
' the caller's configuration, and then rebuild the grids through DataReLoad. Screen input and
' imported rows both pass through the same row checks in checkInputData.
Imports System.ComponentModel
Imports System.IO
Imports VALVIRIO.SystemDrawing.Model.Config
Imports Belnedex.ExBook.EC
Imports Belnedex.CadDrawing
Public Class UserClientData
    Inherits DialogBaseBase

    ''' <summary>
    ''' Relative to the application's startup folder; export copies this workbook and fills its
    ''' first two sheets.
    ''' </summary>
    Private _templateFileName As String = Path.Combine("ExcelTemplates", "UserClientTemplate.xlsx")
    ''' <summary>
    ''' Forced onto whatever name the user types in the export dialog, and used as the default
    ''' extension for both file dialogs.
    ''' </summary>
    Const _extension As String = ".xlsx"
    Const _exportFileName As String = "UserClientData.xlsx"

    ''' <summary>
    ''' Process name that RunApplication looks up after opening the exported file.
    ''' </summary>
    Const _excelProcessName As String = "EXCEL"

#Region "PrivateDat"

    ''' <summary>
    ''' The client collection from the caller's configuration; save, delete and import add to or
    ''' remove from its UserClientDict directly.
    ''' </summary>
    Private _userClients As ClientDatas = Nothing
    ''' <summary>
    ''' ClientData being shown or saved; SelectData overwrites it each time a row is loaded, so it
    ''' is not a stable handle across a reload.
    ''' </summary>
    Private _userClient As ClientData = Nothing
    ''' <summary>
    ''' Sites of the shown client. Right after SelectData it is the client's own UserLocales object;
    ''' the location dialog code replaces it with a fresh one rebuilt from the grid, and the New
    ''' button sets it to Nothing.
    ''' </summary>
    Private _userLocales As UserLocales = Nothing
    ''' <summary>
    ''' UserLocale being edited by the location dialog or copied out of a grid row during save.
    ''' </summary>
    Private _userLocale As UserLocale = Nothing
    ''' <summary>
    ''' True while the controls match the stored data; every handler that changes it also sets the
    ''' save button's Enabled to its opposite.
    ''' </summary>
    Private _isSaved As Boolean = False
    ''' <summary>
    ''' When True, save builds a new ClientData instead of updating the object in the selected grid
    ''' row.
    ''' </summary>
    Private _isNew As Boolean = False
    ''' <summary>
    ''' Row index in the company grid of the shown client, or -1 when the grid is empty.
    ''' </summary>
    Private _selectIndex As Integer
    ''' <summary>
    ''' Country selected when the form is cleared or a client has no country; it must match a key in
    ''' CountryCollectionClass to be found.
    ''' </summary>
    Private _defaultCountry As String = "United Kingdom"

    ''' <summary>
    ''' Column indexes of the company grid; the Key column stores the ClientData object, not text.
    ''' </summary>
    Private Enum leftGridCols
        Key = 0
        CompanyName = 1
    End Enum

    ''' <summary>
    ''' Column indexes of the location grid, used both for reading cells and as the sort key passed
    ''' to loadLocationData.
    ''' </summary>
    Private Enum bottomGridCols
        Key = 0
        Description = 1
        Add1 = 2
        TownCity = 3
        TelNo = 4
    End Enum

    ''' <summary>
    ''' Values bound behind the action entries of the location combo box; SelectionChangeCommitted
    ''' compares SelectedValue against these.
    ''' </summary>
    Private Enum locateComboItems
        EditLocation = 0
        NewLocation = 1
        DeleteLocation = 2
    End Enum

    ''' <summary>
    ''' Country list for the combo box and the export's country sheet. Being a SortedList, it keeps
    ''' entries ordered by country name, so both the combo and the exported sheet list countries
    ''' alphabetically. Only the names are shown or written; the string values are read only to
    ''' measure text width.
    ''' </summary>
    Public Class CountryCollectionClass
        Private _Items As SortedList

        Public Property Items() As SortedList
            Get
                Return _Items
            End Get
            Set(ByVal Value As SortedList)
                _Items = Value
            End Set
        End Property

        ''' <summary>
        ''' Each call builds the full list again; SortedList.Add throws on a duplicate key, so a
        ''' name may appear only once.
        ''' </summary>
        Sub New()
            Items = New SortedList
            Items.Add("Afghanistan", "DO005O0013")
            Items.Add("Aland Islands", "DO005O0014")
            Items.Add("Albania", "DO005O0015")
            Items.Add("Algeria", "DO005O0016")
            Items.Add("American Samoa", "DO005O0017")
            Items.Add("Andorra", "DO005O0018")
            Items.Add("Angola", "DO005O0019")
            Items.Add("Anguilla", "DO005O0020")
            Items.Add("Antarctica", "DO005O0021")
            Items.Add("Antigua and Barbuda", "DO005O0022")
            Items.Add("Argentina", "DO005O0023")
            Items.Add("Armenia", "DO005O0024")
            Items.Add("Aruba", "DO005O0025")
            Items.Add("Australia", "DO005O0026")
            Items.Add("Austria", "DO005O0027")
            Items.Add("Azerbaijan", "DO005O0028")
            Items.Add("Bahamas", "DO005O0029")
            Items.Add("Bahrain", "DO005O0030")
            Items.Add("Bangladesh", "DO005O0031")
            Items.Add("Barbados", "DO005O0032")
            Items.Add("Belarus", "DO005O0033")
            Items.Add("Belgium", "DO005O0034")
            Items.Add("Belize", "DO005O0035")
            Items.Add("Benin", "DO005O0036")
            Items.Add("Bermuda", "DO005O0037")
            Items.Add("Bhutan", "DO005O0038")
            Items.Add("Bolivia, Plurinational State of", "DO005O0039")
            Items.Add("Bosnia and Herzegovina", "DO005O0040")
            Items.Add("Botswana", "DO005O0041")
            Items.Add("Bouvet Island", "DO005O0042")
            Items.Add("Brazil", "DO005O0043")
            Items.Add("British Indian Ocean Territory", "DO005O0044")
            Items.Add("Brunei Darussalam", "DO005O0045")
            Items.Add("Bulgaria", "DO005O0046")
            Items.Add("Burkina Faso", "DO005O0047")
            Items.Add("Burundi", "DO005O0048")
            Items.Add("Cambodia", "DO005O0049")
            Items.Add("Cameroon", "DO005O0050")
            Items.Add("Canada", "DO005O0051")
            Items.Add("Cape Verde", "DO005O0052")
            Items.Add("Cayman Islands", "DO005O0053")
            Items.Add("Central African Republic", "DO005O0054")
            Items.Add("Chad", "DO005O0055")
            Items.Add("Chile", "DO005O0056")
            Items.Add("China", "DO005O0057")
            Items.Add("Christmas Island", "DO005O0058")
            Items.Add("Cocos (Keeling) Islands", "DO005O0059")
            Items.Add("Colombia", "DO005O0060")
            Items.Add("Comoros", "DO005O0061")
            Items.Add("Congo", "DO005O0062")
            Items.Add("Congo, the Democratic Republic of the", "DO005O0063")
            Items.Add("Cook Islands", "DO005O0064")
            Items.Add("Costa Rica", "DO005O0065")
            Items.Add("Cote d'Ivoire", "DO005O0066")
            Items.Add("Croatia", "DO005O0067")
            Items.Add("Cuba", "DO005O0068")
            Items.Add("Cyprus", "DO005O0069")
            Items.Add("Czech Republic", "DO005O0070")
            Items.Add("Denmark", "DO005O0071")
            Items.Add("Djibouti", "DO005O0072")
            Items.Add("Dominica", "DO005O0073")
            Items.Add("Dominican Republic", "DO005O0074")
            Items.Add("Ecuador", "DO005O0075")
            Items.Add("Egypt", "DO005O0076")
            Items.Add("El Salvador", "DO005O0077")
            Items.Add("Equatorial Guinea", "DO005O0078")
            Items.Add("Eritrea", "DO005O0079")
            Items.Add("Estonia", "DO005O0080")
            Items.Add("Ethiopia", "DO005O0081")
            Items.Add("Falkland Islands (Malvinas)", "DO005O0082")
            Items.Add("Faroe Islands", "DO005O0083")
            Items.Add("Fiji", "DO005O0084")
            Items.Add("Finland", "DO005O0085")
            Items.Add("France", "DO005O0086")
            Items.Add("French Guiana", "DO005O0087")
            Items.Add("French Polynesia", "DO005O0088")
            Items.Add("French Southern Territories", "DO005O0089")
            Items.Add("Gabon", "DO005O0090")
            Items.Add("Gambia", "DO005O0091")
            Items.Add("Georgia", "DO005O0092")
            Items.Add("Germany", "DO005O0093")
            Items.Add("Ghana", "DO005O0094")
            Items.Add("Gibraltar", "DO005O0095")
            Items.Add("Greece", "DO005O0096")
            Items.Add("Greenland", "DO005O0097")
            Items.Add("Grenada", "DO005O0098")
            Items.Add("Guadeloupe", "DO005O0099")
            Items.Add("Guam", "DO005O0100")
            Items.Add("Guatemala", "DO005O0101")
            Items.Add("Guernsey", "DO005O0102")
            Items.Add("Guinea", "DO005O0103")
            Items.Add("Guinea-Bissau", "DO005O0104")
            Items.Add("Guyana", "DO005O0105")
            Items.Add("Haiti", "DO005O0106")
            Items.Add("Heard Island and McDonald Islands", "DO005O0107")
            Items.Add("Holy See (Vatican City State)", "DO005O0108")
            Items.Add("Honduras", "DO005O0109")
            Items.Add("Hong Kong", "DO005O0110")
            Items.Add("Hungary", "DO005O0111")
            Items.Add("Iceland", "DO005O0112")
            Items.Add("India", "DO005O0113")
            Items.Add("Indonesia", "DO005O0114")
            Items.Add("Iran, Islamic Republic of", "DO005O0115")
            Items.Add("Iraq", "DO005O0116")
            Items.Add("Ireland", "DO005O0117")
            Items.Add("Isle of Man", "DO005O0118")
            Items.Add("Israel", "DO005O0119")
            Items.Add("Italy", "DO005O0120")
            Items.Add("Jamaica", "DO005O0121")
            Items.Add("Japan", "DO005O0122")
            Items.Add("Jersey", "DO005O0123")
            Items.Add("Jordan", "DO005O0124")
            Items.Add("Kazakhstan", "DO005O0125")
            Items.Add("Kenya", "DO005O0126")
            Items.Add("Kiribati", "DO005O0127")
            Items.Add("Korea, Democratic People's Republic of", "DO005O0128")
            Items.Add("Korea, Republic of", "DO005O0129")
            Items.Add("Kosovo", "DO001O0034")
            Items.Add("Kuwait", "DO005O0130")
            Items.Add("Kyrgyzstan", "DO005O0131")
            Items.Add("Lao People's Democratic Republic", "DO005O0132")
            Items.Add("Latvia", "DO005O0133")
            Items.Add("Lebanon", "DO005O0134")
            Items.Add("Lesotho", "DO005O0135")
            Items.Add("Liberia", "DO005O0136")
            Items.Add("Libyan Arab Jamahiriya", "DO005O0137")
            Items.Add("Liechtenstein", "DO005O0138")
            Items.Add("Lithuania", "DO005O0139")
            Items.Add("Luxembourg", "DO005O0140")
            Items.Add("Macao", "DO005O0141")
            Items.Add("Macedonia, the former Yugoslav Republic of", "DO005O0142")
            Items.Add("Madagascar", "DO005O0143")
            Items.Add("Malawi", "DO005O0144")
            Items.Add("Malaysia", "DO005O0145")
            Items.Add("Maldives", "DO005O0146")
            Items.Add("Mali", "DO005O0147")
            Items.Add("Malta", "DO005O0148")
            Items.Add("Marshall Islands", "DO005O0149")
            Items.Add("Martinique", "DO005O0150")
            Items.Add("Mauritania", "DO005O0151")
            Items.Add("Mauritius", "DO005O0152")
            Items.Add("Mayotte", "DO005O0153")
            Items.Add("Mexico", "DO005O0154")
            Items.Add("Micronesia, Federated States of", "DO005O0155")
            Items.Add("Moldova, Republic of", "DO005O0156")
            Items.Add("Monaco", "DO005O0157")
            Items.Add("Mongolia", "DO005O0158")
            Items.Add("Montenegro", "DO005O0159")
            Items.Add("Montserrat", "DO005O0160")
            Items.Add("Morocco", "DO005O0161")
            Items.Add("Mozambique", "DO005O0162")
            Items.Add("Myanmar", "DO005O0163")
            Items.Add("Namibia", "DO005O0164")
            Items.Add("Nauru", "DO005O0165")
            Items.Add("Nepal", "DO005O0166")
            Items.Add("Netherlands", "DO005O0167")
            Items.Add("Netherlands Antilles", "DO005O0168")
            Items.Add("New Caledonia", "DO005O0169")
            Items.Add("New Zealand", "DO005O0170")
            Items.Add("Nicaragua", "DO005O0171")
            Items.Add("Niger", "DO005O0172")
            Items.Add("Nigeria", "DO005O0173")
            Items.Add("Niue", "DO005O0174")
            Items.Add("Norfolk Island", "DO005O0175")
            Items.Add("Northern Mariana Islands", "DO005O0176")
            Items.Add("Norway", "DO005O0177")
            Items.Add("Oman", "DO005O0178")
            Items.Add("Pakistan", "DO005O0179")
            Items.Add("Palau", "DO005O0180")
            Items.Add("Palestinian Territory, Occupied", "DO005O0181")
            Items.Add("Panama", "DO005O0182")
            Items.Add("Papua New Guinea", "DO005O0183")
            Items.Add("Paraguay", "DO005O0184")
            Items.Add("Peru", "DO005O0185")
            Items.Add("Philippines", "DO005O0186")
            Items.Add("Pitcairn", "DO005O0187")
            Items.Add("Poland", "DO005O0188")
            Items.Add("Portugal", "DO005O0189")
            Items.Add("Puerto Rico", "DO005O0190")
            Items.Add("Qatar", "DO005O0191")
            Items.Add("Reunion", "DO005O0192")
            Items.Add("Romania", "DO005O0193")
            Items.Add("Russian Federation", "DO005O0194")
            Items.Add("Rwanda", "DO005O0195")
            Items.Add("Saint Barthelemy", "DO005O0196")
            Items.Add("Saint Helena, Ascension and Tristan da Cunha", "DO005O0197")
            Items.Add("Saint Kitts and Nevis", "DO005O0198")
            Items.Add("Saint Lucia", "DO005O0199")
            Items.Add("Saint Martin (French part)", "DO005O0200")
            Items.Add("Saint Pierre and Miquelon", "DO005O0201")
            Items.Add("Saint Vincent and the Grenadines", "DO005O0202")
            Items.Add("Samoa", "DO005O0203")
            Items.Add("San Marino", "DO005O0204")
            Items.Add("Sao Tome and Principe", "DO005O0205")
            Items.Add("Saudi Arabia", "DO005O0206")
            Items.Add("Senegal", "DO005O0207")
            Items.Add("Serbia", "DO005O0208")
            Items.Add("Seychelles", "DO005O0209")
            Items.Add("Sierra Leone", "DO005O0210")
            Items.Add("Singapore", "DO005O0211")
            Items.Add("Slovakia", "DO005O0212")
            Items.Add("Slovenia", "DO005O0213")
            Items.Add("Solomon Islands", "DO005O0214")
            Items.Add("Somalia", "DO005O0215")
            Items.Add("South Africa", "DO005O0216")
            Items.Add("South Georgia and the South Sandwich Islands", "DO005O0217")
            Items.Add("Spain", "DO005O0218")
            Items.Add("Sri Lanka", "DO005O0219")
            Items.Add("Sudan", "DO005O0220")
            Items.Add("Suriname", "DO005O0221")
            Items.Add("Svalbard and Jan Mayen", "DO005O0222")
            Items.Add("Swaziland", "DO005O0223")
            Items.Add("Sweden", "DO005O0224")
            Items.Add("Switzerland", "DO005O0225")
            Items.Add("Syrian Arab Republic", "DO005O0226")
            Items.Add("Taiwan", "DO005O0227")
            Items.Add("Tajikistan", "DO005O0228")
            Items.Add("Tanzania, United Republic of", "DO005O0229")
            Items.Add("Thailand", "DO005O0230")
            Items.Add("Timor-Leste", "DO005O0231")
            Items.Add("Togo", "DO005O0232")
            Items.Add("Tokelau", "DO005O0233")
            Items.Add("Tonga", "DO005O0234")
            Items.Add("Trinidad and Tobago", "DO005O0235")
            Items.Add("Tunisia", "DO005O0236")
            Items.Add("Turkey", "DO005O0237")
            Items.Add("Turkmenistan", "DO005O0238")
            Items.Add("Turks and Caicos Islands", "DO005O0239")
            Items.Add("Tuvalu", "DO005O0240")
            Items.Add("Uganda", "DO005O0241")
            Items.Add("Ukraine", "DO005O0242")
            Items.Add("United Arab Emirates", "DO005O0243")
            Items.Add("United Kingdom", "DO005O0244")
            Items.Add("United States", "DO005O0245")
            Items.Add("United States Minor Outlying Islands", "DO005O0246")
            Items.Add("Uruguay", "DO005O0247")
            Items.Add("Uzbekistan", "DO005O0248")
            Items.Add("Vanuatu", "DO005O0249")
            Items.Add("Venezuela, Bolivarian Republic of", "DO005O0250")
            Items.Add("Viet Nam", "DO005O0251")
            Items.Add("Virgin Islands, British", "DO005O0252")
            Items.Add("Virgin Islands, U.S.", "DO005O0253")
            Items.Add("Wallis and Futuna", "DO005O0254")
            Items.Add("Western Sahara", "DO005O0255")
            Items.Add("Yemen", "DO005O0256")
            Items.Add("Zambia", "DO005O0257")
            Items.Add("Zimbabwe", "DO005O0258")
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Builds the form for the configuration passed in and shows the first company. Headers and
    ''' combo boxes are set before LoadData, because LoadData and SelectData pick items in the
    ''' country combo.
    ''' </summary>
    Public Sub New(root As IDialogArgs)

        InitializeComponent()

        initializeWindow(Me)
        Dim title As String = getString("D0025F0000")
        Me.Text = title

        ' Column 0 of each grid is the object key column and gets no header text.
        _companyDataGrid.Columns(1).HeaderText = getString("D0025F0005")
        _locationDataGrid.Columns(1).HeaderText = getString("D0025F0018")
        _locationDataGrid.Columns(2).HeaderText = getString("D0025F0019")
        _locationDataGrid.Columns(3).HeaderText = getString("D0025F0020")
        _locationDataGrid.Columns(4).HeaderText = getString("D0025F0021")

        ' The country combo must be bound before LoadData runs, since clearContols and SelectData
        ' look for their country among its items.
        InitializeCountryComboBox()
        InitializeLocateComboBox(True)

        ' Set before LoadData so the save button starts disabled; LoadData detaches the change
        ' handlers while filling controls, so loading itself does not mark the form unsaved.
        _isSaved = True
        _userClients = root.AppConfig.UserClientData
        LoadData(System.ComponentModel.ListSortDirection.Ascending)
        _saveToolStripButton.Enabled = Not _isSaved

    End Sub

    ''' <summary>
    ''' Shared handler for text changes in text boxes and the country combo, and for rows added,
    ''' removed or edited in the location grid; any of these marks the form unsaved and enables
    ''' save.
    ''' </summary>
    Private Sub Control_TextChanged(sender As Object, e As EventArgs)

        _isSaved = False
        _saveToolStripButton.Enabled = Not _isSaved

    End Sub

    ''' <summary>
    ''' Binds the country combo to a list whose display and value are both the country name, so
    ''' SelectedValue is the same string that ClientData.Country, _defaultCountry and import rows
    ''' hold.
    ''' </summary>
    Private Sub InitializeCountryComboBox()
        Dim list As New ArrayList()
        Dim formFont As Font = Me.Font
        Dim width As Decimal = 13
        Dim maxsize As Size = Size.Empty

        Dim countries As New CountryCollectionClass()
        ' Tracks the largest measured size among the entries; only its width is used below.
        For Each de As DictionaryEntry In countries.Items
            ' set the max width for our combobox dropdown
            Dim textSize As Size = TextRenderer.MeasureText(de.Value.ToString(), formFont)

            If maxsize.Width < textSize.Width Then maxsize = textSize
            list.Add(New DictionaryEntry(de.Key.ToString(), de.Key.ToString()))
        Next
        ' Clearing Items is allowed only while no DataSource is bound, so this method has to run
        ' before the combo is bound.
        _countryComboBox.Items.Clear()
        _countryComboBox.DataSource = list
        _countryComboBox.DisplayMember = "Key"
        _countryComboBox.ValueMember = "Value"
        ' Selects the default country; if no entry matches, the combo keeps whatever the binding
        ' selected first.
        For Each dy As DictionaryEntry In _countryComboBox.Items
            If dy.Value = _defaultCountry Then
                _countryComboBox.SelectedItem = dy
                Exit For
            End If
        Next
        ' Widens the drop-down list to the widest measured text plus 20 pixels so long entries are
        ' not cut off.
        _countryComboBox.DropDownWidth = maxsize.Width + 20
    End Sub
    ''' <summary>
    ''' Rebinds the location combo. In view mode it holds one prompt entry with value -1, which
    ''' matches no locateComboItems value; otherwise it holds the edit, new and delete actions.
    ''' DropDown switches to the actions and DropDownClosed switches back.
    ''' </summary>
    Private Sub InitializeLocateComboBox(Optional viewMode As Boolean = True)
        Dim list As New ArrayList()
        If viewMode Then
            list.Add(New DictionaryEntry(getString("D0025F0023"), -1))
        Else
            list.Add(New DictionaryEntry(getString("D0025F0024"), locateComboItems.EditLocation))
            list.Add(New DictionaryEntry(getString("D0025F0025"), locateComboItems.NewLocation))
            list.Add(New DictionaryEntry(getString("D0025F0026"), locateComboItems.DeleteLocation))
        End If

        ' Detaches the old list before binding the new one, so the combo drops its previous items
        ' and selection.
        _locateComboBox.DataSource = Nothing
        _locateComboBox.DataSource = list
        _locateComboBox.DisplayMember = "Key"
        _locateComboBox.ValueMember = "Value"
    End Sub
    ''' <summary>
    ''' Rebuilds the company grid from _userClients and selects the first row after sorting.
    ''' Handlers are off for the whole rebuild so filling controls does not count as an edit.
    ''' </summary>
    Private Sub LoadData(Optional sort As System.ComponentModel.ListSortDirection = System.ComponentModel.ListSortDirection.Ascending)
        Dim rowIndex As Integer = -1

        ' Removing a handler that is not attached does nothing, so this is safe even on first
        ' load, and it stops AddHandlerControl from attaching a second copy.
        RemoveHandlerControl()
        clearContols()
        _companyDataGrid.Rows.Clear()

        For Each clientDataKv As KeyValuePair(Of ClientData, Integer) In _userClients.UserClientDict
            ' The entry named "<default price list>" is kept in the collection but never listed,
            ' exported or selectable here.
            If clientDataKv.Key.CompanyName <> "<default price list>" Then
                _companyDataGrid.Rows.Add()
                rowIndex = _companyDataGrid.RowCount - 1
                _companyDataGrid.Item(leftGridCols.Key, rowIndex).Value = clientDataKv.Key
                _companyDataGrid.Item(leftGridCols.CompanyName, rowIndex).Value = clientDataKv.Key.CompanyName
            End If
        Next

        ' Sorting reorders rows, so row 0 below is the first company in sorted order, not the
        ' first one in the dictionary.
        _companyDataGrid.Sort(_companyDataGrid.Columns(leftGridCols.CompanyName), sort)

        ' rowIndex stays -1 only when no company was added; the form then starts in new-client
        ' mode with nothing selected.
        If rowIndex < 0 Then
            _selectIndex = rowIndex
            _isNew = True
        Else
            _selectIndex = 0
            _companyDataGrid.ClearSelection()
            SelectData(_selectIndex)
        End If

        ' Handlers go back on only after every control holds loaded data.
        AddHandlerControl()

    End Sub
    ''' <summary>
    ''' Copies the ClientData in grid row idx into the controls and loads its sites; a negative
    ''' index does nothing. Callers detach the change handlers first so the copy does not mark the
    ''' form unsaved.
    ''' </summary>
    Private Sub SelectData(idx As Integer)

        If idx >= 0 Then

            _userClient = _companyDataGrid.Item(leftGridCols.Key, idx).Value
            _companyNameTextBox.Text = _userClient.CompanyName
            _add1TextBox.Text = _userClient.Add1
            _add2TextBox.Text = _userClient.Add2
            _add3TextBox.Text = _userClient.Add3
            _townCityTextBox.Text = _userClient.TownCity
            _countyTextBox.Text = _userClient.County
            _postCodeTextBox.Text = _userClient.PostCode

            ' Only a non-empty country is matched; an empty or unlisted country leaves the combo
            ' on its previous selection.
            For Each dy As DictionaryEntry In _countryComboBox.Items
                If Not String.Empty.Equals(_userClient.Country) AndAlso dy.Value = _userClient.Country Then
                    _countryComboBox.SelectedItem = dy
                End If
            Next

            _contactTextBox.Text = _userClient.Contact
            _telNoTextBox.Text = _userClient.TelNo
            _mailTextBox.Text = _userClient.Email

            ' The grid then shows these locale objects, so deleting a site edits this client's
            ' dictionary directly.
            _userLocales = _userClient.UserLocales

            loadLocationData()

        End If

    End Sub
    ''' <summary>
    ''' Fills the location grid from _userLocales, one row per site, and sorts it; the default is
    ''' Description ascending. Called with handlers attached from the location combo, the added rows
    ''' mark the form unsaved.
    ''' </summary>
    Private Sub loadLocationData(Optional locationSortKey As bottomGridCols = bottomGridCols.Description,
                                Optional locationSort As System.ComponentModel.ListSortDirection = System.ComponentModel.ListSortDirection.Ascending)
        Dim rowIndex As Integer = -1
        _locationDataGrid.Rows.Clear()
        For Each clientLoactionKv As KeyValuePair(Of UserLocale, Integer) In _userLocales.UserLocaleDict

            _locationDataGrid.Rows.Add()
            rowIndex = _locationDataGrid.RowCount - 1
            _locationDataGrid.Item(bottomGridCols.Key, rowIndex).Value = clientLoactionKv.Key
            _locationDataGrid.Item(bottomGridCols.Description, rowIndex).Value = clientLoactionKv.Key.Description
            _locationDataGrid.Item(bottomGridCols.Add1, rowIndex).Value = clientLoactionKv.Key.Add1
            _locationDataGrid.Item(bottomGridCols.TownCity, rowIndex).Value = clientLoactionKv.Key.TownCity
            _locationDataGrid.Item(bottomGridCols.TelNo, rowIndex).Value = clientLoactionKv.Key.TelNo

        Next
        ' The enum value is used directly as the column index, e.g. bottomGridCols.TownCity sorts
        ' by column 3.
        _locationDataGrid.Sort(_locationDataGrid.Columns(CInt(locationSortKey)), locationSort)
    End Sub
    ''' <summary>
    ''' Discards screen edits by reloading from _userClients, keeps the company grid's current sort
    ''' direction, and marks the form saved. Afterwards row 0 is selected, or new mode is on if the
    ''' grid is empty.
    ''' </summary>
    Private Sub DataReLoad()

        _isSaved = True
        Dim sort As System.ComponentModel.ListSortDirection

        ' Any order other than Ascending, None included, reloads in Descending order.
        If _companyDataGrid.SortOrder = SortOrder.Ascending Then
            sort = System.ComponentModel.ListSortDirection.Ascending
        Else
            sort = System.ComponentModel.ListSortDirection.Descending
        End If

        LoadData(sort)
        _saveToolStripButton.Enabled = Not _isSaved

        ' Overrides the _isNew set inside LoadData so it follows the row count after the reload.
        If _companyDataGrid.RowCount = 0 Then
            _isNew = True
        Else
            _isNew = False
        End If

    End Sub
    ''' <summary>
    ''' Writes the controls into a new or the selected ClientData, rebuilds its sites from the
    ''' location grid, adds it to the collection if it is not there yet, then reloads and selects
    ''' the saved client again. Nothing is written when validateInput fails.
    ''' </summary>
    Private Sub _saveToolStripButton_Click(sender As Object, e As EventArgs) Handles _saveToolStripButton.Click
        If Not validateInput() Then
            Exit Sub
        End If

        ' In edit mode the object comes from the grid row at _selectIndex, which must still point
        ' at the shown client.
        If _isNew Then

            _userClient = New ClientData
        Else
            _userClient = _companyDataGrid.Item(leftGridCols.Key, _selectIndex).Value
        End If

        _userClient.CompanyName = _companyNameTextBox.Text
        _userClient.Add1 = _add1TextBox.Text
        _userClient.Add2 = _add2TextBox.Text
        _userClient.Add3 = _add3TextBox.Text
        _userClient.TownCity = _townCityTextBox.Text
        _userClient.County = _countyTextBox.Text
        _userClient.PostCode = _postCodeTextBox.Text
        ' Stores the selected country name, because the combo's value member is the name.
        _userClient.Country = _countryComboBox.SelectedValue

        _userClient.Contact = _contactTextBox.Text
        _userClient.TelNo = _telNoTextBox.Text
        _userClient.Email = _mailTextBox.Text

        ' The site list is rebuilt from the grid rows in their displayed order, not taken from
        ' _userLocales; cell text is written back into each row's UserLocale first.
        _userClient.UserLocales = Nothing
        _userLocales = New UserLocales()

        If 0 <> _locationDataGrid.RowCount Then

            For rowIndex As Integer = 0 To _locationDataGrid.RowCount - 1

                _userLocale = _locationDataGrid.Item(bottomGridCols.Key, rowIndex).Value
                _userLocale.Description = _locationDataGrid.Item(bottomGridCols.Description, rowIndex).Value
                _userLocale.Add1 = _locationDataGrid.Item(bottomGridCols.Add1, rowIndex).Value
                _userLocale.TownCity = _locationDataGrid.Item(bottomGridCols.TownCity, rowIndex).Value
                _userLocale.TelNo = _locationDataGrid.Item(bottomGridCols.TelNo, rowIndex).Value
                ' The value stored with each site is its 1-based position in the rebuilt list:
                ' with three rows the sites get 1, 2 and 3.
                _userLocales.UserLocaleDict.Add(_userLocale, _userLocales.UserLocaleDict.Values.Count + 1)

            Next

        End If

        _userClient.UserLocales = _userLocales

        ' Puts the updated object back into the row's key cell.
        If Not _isNew Then
            _companyDataGrid.Item(leftGridCols.Key, _selectIndex).Value = _userClient
        End If

        ' Kept because DataReLoad calls SelectData, which overwrites _userClient with the first
        ' row's client.
        Dim setClient As ClientData = _userClient
        ' A client not yet in the collection gets the next number after the current count: with 4
        ' clients present it is stored with 5.
        If Not _userClients.UserClientDict.ContainsKey(_userClient) Then

            _userClients.UserClientDict.Add(_userClient, _userClients.UserClientDict.Values.Count + 1)

        End If

        ' Reload resets the form to saved and row 0; the loop below then finds the saved client's
        ' new row, since sorting may have moved it.
        DataReLoad()


        ' Handlers stay off while the saved client is shown again, so selecting it does not mark
        ' the form unsaved.
        RemoveHandlerControl()

        For rowIdx As Integer = 0 To _companyDataGrid.RowCount - 1

            If _companyDataGrid.Item(leftGridCols.Key, rowIdx).Value.Equals(setClient) Then

                _selectIndex = rowIdx
                SelectData(_selectIndex)
                _companyDataGrid.Rows(_selectIndex).Selected = True
                _companyDataGrid.CurrentCell = _companyDataGrid.Item(leftGridCols.CompanyName, _selectIndex)
            End If
        Next
        AddHandlerControl()

    End Sub
    ''' <summary>
    ''' Returns True when the controls may be saved or the form closed. It turns the screen into the
    ''' same rows an import would hold (one client row plus one row per site, all numbered "1") and
    ''' runs checkInputData in screen mode, which shows a message for each bad row.
    ''' </summary>
    Private Function validateInput() As Boolean
        Dim result As Boolean = False
        ' All rows share number "1", so the duplicate-number and orphan-site checks in
        ' checkInputData cannot fail here; only the empty name and empty country checks can.
        Dim no As String = "1"
        Dim importDatas As List(Of ImportData) = New List(Of ImportData)
        Dim inputData As ImportData = Nothing
        Dim isBlank As Boolean = True

        inputData = New ImportData
        inputData.No = no
        inputData.LocationsSitesFlag = String.Empty
        inputData.CompanyName = _companyNameTextBox.Text
        If inputData.CompanyName Is Nothing Then
            inputData.CompanyName = String.Empty
        End If

        ' isBlank stays True only if every text field is empty; a blank form is accepted without
        ' any checks.
        If Not String.IsNullOrEmpty(inputData.CompanyName) Then isBlank = False

        inputData.Add1 = _add1TextBox.Text
        If Not String.IsNullOrEmpty(inputData.Add1) Then isBlank = False
        inputData.Add2 = _add2TextBox.Text
        If Not String.IsNullOrEmpty(inputData.Add2) Then isBlank = False
        inputData.Add3 = _add3TextBox.Text
        If Not String.IsNullOrEmpty(inputData.Add3) Then isBlank = False
        inputData.TownCity = _townCityTextBox.Text
        If Not String.IsNullOrEmpty(inputData.TownCity) Then isBlank = False
        inputData.County = _countyTextBox.Text
        If Not String.IsNullOrEmpty(inputData.County) Then isBlank = False
        inputData.PostCode = _postCodeTextBox.Text
        If Not String.IsNullOrEmpty(inputData.PostCode) Then isBlank = False
        ' Country is not counted toward isBlank, because the combo always holds a selection.
        inputData.Country = _countryComboBox.SelectedValue
        inputData.Contact = _contactTextBox.Text
        If Not String.IsNullOrEmpty(inputData.Contact) Then isBlank = False
        inputData.TelNo = _telNoTextBox.Text
        If Not String.IsNullOrEmpty(inputData.TelNo) Then isBlank = False
        inputData.Email = _mailTextBox.Text
        If Not String.IsNullOrEmpty(inputData.Email) Then isBlank = False

        importDatas.Add(inputData)

        ' Sites come from _userLocales, which after the New button is Nothing, so a fresh client
        ' is checked without sites.
        If _userLocales IsNot Nothing Then
            For Each locale As UserLocale In _userLocales.UserLocaleDict.Keys
                inputData = New ImportData
                inputData.No = no
                inputData.LocationsSitesFlag = "1"
                inputData.CompanyName = locale.Description

                ' The Description shown in the grid row for this same object wins over the
                ' object's own Description; rows are matched by reference.
                For Each r As System.Windows.Forms.DataGridViewRow In _locationDataGrid.Rows

                    If r.Cells(bottomGridCols.Key).Value Is locale Then
                        inputData.CompanyName = r.Cells(bottomGridCols.Description).Value
                    End If
                Next

                If inputData.CompanyName Is Nothing Then
                    inputData.CompanyName = String.Empty
                End If

                inputData.Add1 = locale.Add1
                inputData.Add2 = locale.Add2
                inputData.Add3 = locale.Add3
                inputData.TownCity = locale.TownCity
                inputData.County = locale.County
                inputData.PostCode = locale.PostCode
                inputData.Country = locale.Country
                inputData.Contact = locale.Contact
                inputData.TelNo = locale.TelNo
                inputData.Email = locale.Email
                importDatas.Add(inputData)
                ' Any site at all makes the input non-blank, even one whose fields are all empty.
                isBlank = False
            Next
        End If

        ' In screen mode checkInputData returns an empty list if any row failed, so Any() is True
        ' only when every row passed.
        If isBlank Then
            result = True
        ElseIf checkInputData(importDatas, True).Any() Then
            result = True
        End If

        Return result

    End Function
    ''' <summary>
    ''' Clears the controls for a new client after confirming that unsaved edits may be dropped.
    ''' Nothing is written to the collection until save.
    ''' </summary>
    Private Sub _newToolStripButton_Click(sender As Object, e As EventArgs) Handles _newToolStripButton.Click

        ' A saved form skips the prompt; otherwise any answer other than No goes ahead.
        If _isSaved OrElse MsgBox(getString("D0025M0000"), MsgBoxStyle.YesNo, Me.Name) <> MsgBoxResult.No Then
            RemoveHandlerControl()
            clearContols()
            ' The new client starts without the sites of the client shown before.
            _userLocales = Nothing
            _isNew = True
            AddHandlerControl()
        End If

    End Sub
    ''' <summary>
    ''' Drops screen edits by reloading, then shows again the client that was selected before,
    ''' rather than row 0.
    ''' </summary>
    Private Sub _cancelStripButton_Click(sender As Object, e As EventArgs) Handles _cancelStripButton.Click

        ' Kept because DataReLoad selects row 0 and sets _selectIndex to 0 or -1.
        Dim saveIndex As Integer = _selectIndex
        DataReLoad()
        _selectIndex = saveIndex
        RemoveHandlerControl()
        SelectData(_selectIndex)
        ' After the reload a valid index selects that row; a negative index leaves the form in new
        ' mode.
        If _selectIndex >= 0 Then
            _companyDataGrid.Rows(_selectIndex).Selected = True
            _companyDataGrid.CurrentCell = _companyDataGrid.Item(leftGridCols.CompanyName, _selectIndex)
            _isNew = False
        Else
            _isNew = True
        End If
        _isSaved = True
        _saveToolStripButton.Enabled = Not _isSaved
        AddHandlerControl()

    End Sub
    ''' <summary>
    ''' After confirmation, removes the selected client and its sites from the collection at once,
    ''' without a separate save step, then reloads. In new mode or with nothing selected it only
    ''' reloads, which discards the unsaved input.
    ''' </summary>
    Private Sub _deleteToolStripButton_Click(sender As Object, e As EventArgs) Handles _deleteToolStripButton.Click

        If MsgBox(getString("D0025M0001"), MsgBoxStyle.YesNo, Me.Name) <> MsgBoxResult.No Then

            ' The row's ClientData is also checked against the collection, so a row whose object
            ' is no longer a key is left alone.
            If Not _isNew AndAlso _selectIndex >= 0 AndAlso _userClients.UserClientDict.ContainsKey(_companyDataGrid.Item(leftGridCols.Key, _selectIndex).Value) Then
                CType(_companyDataGrid.Item(leftGridCols.Key, _selectIndex).Value, ClientData).UserLocales.UserLocaleDict.Clear()
                _userClients.UserClientDict.Remove(_companyDataGrid.Item(leftGridCols.Key, _selectIndex).Value)

            End If

            DataReLoad()

        End If

    End Sub
    ''' <summary>
    ''' Switches the form to the clicked company, asking first when there are unsaved edits;
    ''' answering No keeps the current client's data in the controls.
    ''' </summary>
    Private Sub _companyDataGrid_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles _companyDataGrid.CellClick

        ' Header clicks give a row index of -1 and are ignored, as is clicking the row already
        ' shown.
        If e.RowIndex >= 0 AndAlso e.RowIndex <> _selectIndex Then

            If _isSaved OrElse MsgBox(getString("D0025M0000"), MsgBoxStyle.YesNo, Me.Name) <> MsgBoxResult.No Then

                _selectIndex = e.RowIndex
                RemoveHandlerControl()
                SelectData(_selectIndex)
                AddHandlerControl()
                _isSaved = True
                _saveToolStripButton.Enabled = Not _isSaved
                _isNew = False
            End If

        End If

    End Sub
    ''' <summary>
    ''' Opening the list replaces the single prompt with the three location actions.
    ''' </summary>
    Private Sub _locateComboBox_DropDown(sender As Object, e As EventArgs) Handles _locateComboBox.DropDown

        InitializeLocateComboBox(False)

    End Sub
    ''' <summary>
    ''' Carries out the location action that was picked. Delete removes the current site from
    ''' _userLocales and the grid. Edit and New open the location dialog, and on OK rebuild
    ''' _userLocales from the grid and redraw the grid, keeping its sort.
    ''' </summary>
    Private Sub _locateComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles _locateComboBox.SelectionChangeCommitted


        If Not _locateComboBox.SelectedItem Is Nothing Then

            ' The count guard stops a delete when the client has no sites; the current grid row
            ' supplies the object removed from the dictionary.
            If _locateComboBox.SelectedValue = locateComboItems.DeleteLocation Then
                If _userLocales IsNot Nothing AndAlso _userLocales.UserLocaleDict.Count > 0 Then

                    _userLocales.UserLocaleDict.Remove(_locationDataGrid.CurrentRow.Cells(bottomGridCols.Key).Value)
                    _locationDataGrid.Rows.RemoveAt(_locationDataGrid.CurrentRow.Index)
                End If

            Else

                Dim isNewLocal As Boolean = False
                ' With no sites to edit, choosing Edit also creates a new site.
                If _userLocales Is Nothing OrElse _userLocales.UserLocaleDict.Count = 0 Then
                    isNewLocal = True
                ElseIf _locateComboBox.SelectedValue = locateComboItems.NewLocation Then
                    isNewLocal = True
                End If

                If isNewLocal Then
                    _userLocale = New UserLocale
                Else
                    ' Edit starts from the current row's object with the grid's cell text copied
                    ' in, so the dialog opens with what the grid shows.
                    _userLocale = _locationDataGrid.CurrentRow.Cells(bottomGridCols.Key).Value
                    _userLocale.Description = _locationDataGrid.CurrentRow.Cells(bottomGridCols.Description).Value
                    _userLocale.Add1 = _locationDataGrid.CurrentRow.Cells(bottomGridCols.Add1).Value
                    _userLocale.TownCity = _locationDataGrid.CurrentRow.Cells(bottomGridCols.TownCity).Value
                    _userLocale.TelNo = _locationDataGrid.CurrentRow.Cells(bottomGridCols.TelNo).Value
                End If

                ' The dialog receives the locale and, only on OK, ReflectionInputData writes the
                ' entered values into that same object.
                Using frm As New LocationData(_userLocale)
                    frm.ShowDialog(Me)
                    If frm.DialogResult = DialogResult.OK Then
                        frm.ReflectionInputData(_userLocale)

                        If Not isNewLocal Then
                            _locationDataGrid.CurrentRow.Cells(bottomGridCols.Key).Value = _userLocale
                        End If

                        ' A fresh UserLocales is built from the grid rows in row order, with the
                        ' new site appended last, e.g. two rows plus a new site give 1, 2 and 3.
                        _userLocales = New UserLocales()

                        For rowIndex As Integer = 0 To _locationDataGrid.RowCount - 1
                            _userLocales.UserLocaleDict.Add(_locationDataGrid.Item(bottomGridCols.Key, rowIndex).Value, _userLocales.UserLocaleDict.Values.Count + 1)
                        Next

                        If isNewLocal Then
                            _userLocales.UserLocaleDict.Add(_userLocale, _userLocales.UserLocaleDict.Values.Count + 1)
                        End If

                        Dim sortKey As bottomGridCols = bottomGridCols.Description
                        Dim sort As System.ComponentModel.ListSortDirection = System.ComponentModel.ListSortDirection.Ascending
                        ' Reuses the grid's current sort column and direction when redrawing; an
                        ' unsorted grid falls back to Description ascending.
                        If _locationDataGrid.SortedColumn IsNot Nothing Then
                            sortKey = CInt(_locationDataGrid.SortedColumn.Index)
                            If _locationDataGrid.SortOrder = SortOrder.Ascending Then
                                sort = System.ComponentModel.ListSortDirection.Ascending
                            Else
                                sort = System.ComponentModel.ListSortDirection.Descending
                            End If
                        End If

                        loadLocationData(sortKey, sort)
                    End If
                End Using
            End If
        End If

    End Sub
    ''' <summary>
    ''' Puts the prompt entry back once the list closes.
    ''' </summary>
    Private Sub _locateComboBox_DropDownClosed(sender As Object, e As EventArgs) Handles _locateComboBox.DropDownClosed

        InitializeLocateComboBox()

    End Sub
    Private Sub _closeButton_Click(sender As Object, e As EventArgs) Handles _closeButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Blocks closing when the user declines to drop unsaved edits. Validation runs whenever
    ''' closing gets past that prompt, including when nothing was changed; a blank form passes.
    ''' </summary>
    Private Sub UserClientData_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If _isSaved = False Then
            If MsgBox(getString("D0025M0000"), MsgBoxStyle.YesNo, Me.Name) = MsgBoxResult.No Then
                e.Cancel = True
                Return
            End If
        End If
        If validateInput() = False Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Replaces the company list with the contents of the first sheet of a chosen workbook. Each
    ''' row after the header becomes an ImportData, checkInputData drops bad rows with a
    ''' line-numbered message, and the remaining rows are merged into _userClients by company name.
    ''' Any exception is shown as an error and the workbook is closed either way.
    ''' </summary>
    Private Sub _importButton_Click(sender As Object, e As EventArgs) Handles _importButton.Click

        Using ofd As New OpenFileDialog()
            ofd.Title = "Import"
            ofd.DefaultExt = _extension
            ofd.Filter = "Excel Files (*.xlsx)|*.xlsx"
            If ofd.ShowDialog() = DialogResult.OK Then
                Dim rb As New ReportBook(ofd.FileName, "")
                rb.Open()
                Try
                    Dim importDatas As New List(Of ImportData)
                    Dim sheet As ExSheet = rb.ExBook.Sheets(0)
                    ' Row 0 is the header; rows 1 to PageRows - 1 are read. RowIndex keeps the
                    ' sheet row for error messages.
                    For i As Integer = 1 To sheet.PageRows - 1
                        Dim colIndex As Integer = 0
                        Dim rowData As New ImportData()
                        rowData.RowIndex = i
                        ' Columns are read by position: number, site flag, name or description,
                        ' then the address, contact and e-mail fields, in the same order export
                        ' writes them.
                        rowData.No = sheet.GetValueByAddress(i, colIndex).ToString.Trim()
                        colIndex += 1
                        rowData.LocationsSitesFlag = sheet.GetValueByAddress(i, colIndex).ToString.Trim()
                        colIndex += 1
                        rowData.CompanyName = sheet.GetValueByAddress(i, colIndex).ToString.Trim()
                        colIndex += 1
                        rowData.Add1 = sheet.GetValueByAddress(i, colIndex).ToString.Trim()
                        colIndex += 1
                        rowData.Add2 = sheet.GetValueByAddress(i, colIndex).ToString.Trim()
                        colIndex += 1
                        rowData.Add3 = sheet.GetValueByAddress(i, colIndex).ToString.Trim()
                        colIndex += 1
                        rowData.TownCity = sheet.GetValueByAddress(i, colIndex).ToString.Trim()
                        colIndex += 1
                        rowData.County = sheet.GetValueByAddress(i, colIndex).ToString.Trim()
                        colIndex += 1
                        rowData.PostCode = sheet.GetValueByAddress(i, colIndex).ToString.Trim()
                        colIndex += 1
                        rowData.Country = sheet.GetValueByAddress(i, colIndex).ToString.Trim()
                        colIndex += 1
                        rowData.Contact = sheet.GetValueByAddress(i, colIndex).ToString.Trim()
                        colIndex += 1
                        rowData.TelNo = sheet.GetValueByAddress(i, colIndex).ToString.Trim()
                        colIndex += 1
                        rowData.Email = sheet.GetValueByAddress(i, colIndex).ToString.Trim()
                        colIndex += 1
                        importDatas.Add(rowData)
                    Next

                    ' In import mode each bad row is reported and skipped, and the other rows are
                    ' still returned.
                    Dim validDatas As List(Of ImportData) = checkInputData(importDatas)

                    If validDatas.Any() Then

                        ' まず全てのデータをクリアする。
                        Dim importNames As List(Of String) = validDatas.Select(Function(item) item.CompanyName).ToList()
                        ' The "<default price list>" entry always survives the import.
                        importNames.Add("<default price list>")
                        ' Existing clients whose name appears among the imported names keep their
                        ' object and stored number; every other client is removed from the
                        ' collection.
                        Dim keptClients As List(Of KeyValuePair(Of ClientData, Integer)) = _userClients.UserClientDict.Where(Function(item) importNames.Contains(item.Key.CompanyName)).ToList
                        _userClients.UserClientDict.Clear()
                        If keptClients.Any() Then
                            For Each keptClient In keptClients
                                _userClients.UserClientDict.Add(keptClient.Key, keptClient.Value)
                            Next
                        End If
                        ' The site loop below reads _userLocales' count, so it must not be Nothing
                        ' here.
                        If _userLocales Is Nothing Then
                            _userLocales = New UserLocales()
                        End If

                        ' 次に読み込みを行う。
                        Dim clientDict As Dictionary(Of ClientData, Integer) = _userClients.UserClientDict
                        ' Rows without flag "1" are client rows; their number ties them to the
                        ' site rows below.
                        For Each clientRow As ImportData In validDatas.Where(Function(item) item.LocationsSitesFlag <> "1")
                            Dim client As ClientData = Nothing

                            ' A client already in the collection with the same name is updated in
                            ' place instead of added, so repeated imports do not duplicate
                            ' companies.
                            Dim existlist = clientDict.Keys.Where(Function(item) item.CompanyName = clientRow.CompanyName)
                            If existlist.Any Then
                                client = existlist.First
                            Else
                                client = New ClientData
                            End If
                            client.CompanyName = clientRow.CompanyName
                            client.Add1 = clientRow.Add1
                            client.Add2 = clientRow.Add2
                            client.Add3 = clientRow.Add3
                            client.TownCity = clientRow.TownCity
                            client.County = clientRow.County
                            client.PostCode = clientRow.PostCode
                            client.Country = clientRow.Country
                            client.Contact = clientRow.Contact
                            client.TelNo = clientRow.TelNo
                            client.Email = clientRow.Email
                            ' Each imported client's sites are replaced entirely by the site rows
                            ' of the file.
                            client.UserLocales = New UserLocales()
                            ' Site rows are matched by number: a client row numbered "2" collects
                            ' every flag-"1" row numbered "2".
                            For Each locationRow As ImportData In validDatas.Where(Function(item) item.LocationsSitesFlag = "1" AndAlso item.No = clientRow.No)
                                Dim useLocale As New UserLocale()
                                useLocale.Description = locationRow.CompanyName
                                useLocale.Add1 = locationRow.Add1
                                useLocale.Add2 = locationRow.Add2
                                useLocale.Add3 = locationRow.Add3
                                useLocale.TownCity = locationRow.TownCity
                                useLocale.County = locationRow.County
                                useLocale.PostCode = locationRow.PostCode
                                useLocale.Country = locationRow.Country
                                useLocale.Contact = locationRow.Contact
                                useLocale.TelNo = locationRow.TelNo
                                useLocale.Email = locationRow.Email
                                client.UserLocales.UserLocaleDict.Add(useLocale, _userLocales.UserLocaleDict.Values.Count + 1)
                            Next
                            ' Only clients that were not matched by name are added, each with the
                            ' next number after the current count.
                            If Not existlist.Any Then
                                _userClients.UserClientDict.Add(client, _userClients.UserClientDict.Values.Count + 1)
                            End If
                        Next

                        DataReLoad()
                    End If
                Catch ex As Exception
                    ' The error message carries the exception text, with the application's product
                    ' name as the caption.
                    MessageBox.Show(String.Format("Failed to import{0}{1}", Environment.NewLine, ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    ' Runs after success or failure so the source workbook is always closed once
                    ' it was opened.
                    rb.Close()
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Writes the listed companies and their sites to a copy of the template workbook, puts the
    ''' country names on its second sheet, saves it to the chosen folder and offers to open it. The
    ''' existing-file checks only show messages; the write still goes ahead.
    ''' </summary>
    Private Sub _exportButton_Click(sender As Object, e As EventArgs) Handles _exportButton.Click
        Using sfd As New SaveFileDialog()
            sfd.Title = "Export"
            sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            sfd.FileName = _exportFileName
            sfd.DefaultExt = _extension
            sfd.Filter = "Excel Files (*.xlsx)|*.xlsx"
            If sfd.ShowDialog() = DialogResult.OK Then

                Dim outputFolder As String = Path.GetDirectoryName(sfd.FileName)
                ' Whatever extension the user typed is replaced with .xlsx, e.g. "clients.txt"
                ' becomes "clients.xlsx".
                Dim fileName As String = Path.GetFileNameWithoutExtension(sfd.FileName) + _extension

                Dim reportBooks As New List(Of ReportBook)
                Dim fileNames As New List(Of String)

                ' Built from the template path with the output file name, before any check, so it
                ' is always present when the write starts.
                Dim rb As New ReportBook(System.IO.Path.Combine(Application.StartupPath, _templateFileName), fileName)
                reportBooks.Add(rb)
                fileNames.Add(fileName)


                ' The write-protection and in-use checks below run only when a file with the
                ' output name already exists in the folder.
                Dim list As List(Of String) = GetUpdateOutputDocumentList(outputFolder, fileNames)
                If Not reportBooks.Count = 0 AndAlso Not list.Count = 0 Then

                    ' Lists existing files that IsFileWrite cannot open for writing.
                    Dim _lists As List(Of String) = GetDontWriteOutputDocumentList(outputFolder, fileNames)
                    If Not _lists.Count = 0 Then
                        Dim message As String = getString("D0053M0001") + Chr(13) + Chr(10)

                        For Each _t As String In _lists
                            message = message + Chr(13) + Chr(10) + "'" + _t + "'"
                        Next

                        MessageBox.Show(message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                End If

                ' Lists existing files that IsFileAlreadyOpen finds locked.
                If Not reportBooks.Count = 0 AndAlso Not list.Count = 0 Then
                    list = GetUsingOutputDocumentList(outputFolder, fileNames)
                    If Not list.Count = 0 Then
                        Dim message As String = getString("D0053M0002") + Chr(13) + Chr(10)

                        For Each _t As String In list
                            message = message + Chr(13) + Chr(10) + "'" + _t + "'"
                        Next

                        MessageBox.Show(message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
                Try
                    rb.Open()
                    rb.SetActiveSheetNo(0)
                    Dim countries As New CountryCollectionClass()
                    ' The second sheet receives every country name in column 0 from row 0 down, in
                    ' sorted name order.
                    Dim countrySheet As ExSheet = rb.ExBook.Sheets(1)
                    Dim countrySheetRowNo As Integer = 0
                    Dim countrySheetColNo As Integer = 0
                    For Each de As DictionaryEntry In countries.Items
                        countrySheet.SetValueByAddress(countrySheetRowNo, countrySheetColNo, de.Key)
                        countrySheetRowNo += 1
                    Next

                    Dim dataSheet As ExSheet = rb.ExBook.Sheets(0)
                    dataSheet.Activate()
                    ' Data starts at row 1 because row 0 of the data sheet holds the headers.
                    Dim rowIndex As Integer = 1
                    Dim no As Integer = 1
                    Dim colIndex As Integer
                    ' Rows are written in the company grid's current display order, so the export
                    ' follows the on-screen sort.
                    For Each row As DataGridViewRow In _companyDataGrid.Rows
                        Dim userClient As ClientData = _companyDataGrid.Item(leftGridCols.Key, row.Index).Value

                        If userClient.CompanyName <> "<default price list>" Then
                            colIndex = 0
                            ' Each company gets a number starting at 1 and an empty site flag;
                            ' with companies A (two sites) and B (none), sheet rows 1 to 4 read 1
                            ' A, 1 site, 1 site, 2 B.
                            dataSheet.SetValueByAddress(rowIndex, colIndex, no.ToString())
                            colIndex += 1
                            dataSheet.SetValueByAddress(rowIndex, colIndex, String.Empty)
                            colIndex += 1
                            dataSheet.SetValueByAddress(rowIndex, colIndex, userClient.CompanyName)
                            colIndex += 1
                            dataSheet.SetValueByAddress(rowIndex, colIndex, userClient.Add1)
                            colIndex += 1
                            dataSheet.SetValueByAddress(rowIndex, colIndex, userClient.Add2)
                            colIndex += 1
                            dataSheet.SetValueByAddress(rowIndex, colIndex, userClient.Add3)
                            colIndex += 1
                            dataSheet.SetValueByAddress(rowIndex, colIndex, userClient.TownCity)
                            colIndex += 1
                            dataSheet.SetValueByAddress(rowIndex, colIndex, userClient.County)
                            colIndex += 1
                            dataSheet.SetValueByAddress(rowIndex, colIndex, userClient.PostCode)
                            colIndex += 1
                            dataSheet.SetValueByAddress(rowIndex, colIndex, userClient.Country)
                            colIndex += 1
                            dataSheet.SetValueByAddress(rowIndex, colIndex, userClient.Contact)
                            colIndex += 1
                            dataSheet.SetValueByAddress(rowIndex, colIndex, userClient.TelNo)
                            colIndex += 1
                            dataSheet.SetValueByAddress(rowIndex, colIndex, userClient.Email)
                            colIndex += 1
                            rowIndex += 1

                            ' Each site row repeats the company's number and carries flag 1 with
                            ' the description in the name column, which is the layout import reads
                            ' back.
                            If userClient.UserLocales IsNot Nothing Then
                                For Each clientLoactionKv As KeyValuePair(Of UserLocale, Integer) In userClient.UserLocales.UserLocaleDict
                                    colIndex = 0
                                    Dim locale As UserLocale = clientLoactionKv.Key
                                    dataSheet.SetValueByAddress(rowIndex, colIndex, no.ToString())
                                    colIndex += 1
                                    dataSheet.SetValueByAddress(rowIndex, colIndex, 1)
                                    colIndex += 1
                                    dataSheet.SetValueByAddress(rowIndex, colIndex, locale.Description)
                                    colIndex += 1
                                    dataSheet.SetValueByAddress(rowIndex, colIndex, locale.Add1)
                                    colIndex += 1
                                    dataSheet.SetValueByAddress(rowIndex, colIndex, locale.Add2)
                                    colIndex += 1
                                    dataSheet.SetValueByAddress(rowIndex, colIndex, locale.Add3)
                                    colIndex += 1
                                    dataSheet.SetValueByAddress(rowIndex, colIndex, locale.TownCity)
                                    colIndex += 1
                                    dataSheet.SetValueByAddress(rowIndex, colIndex, locale.County)
                                    colIndex += 1
                                    dataSheet.SetValueByAddress(rowIndex, colIndex, locale.PostCode)
                                    colIndex += 1
                                    dataSheet.SetValueByAddress(rowIndex, colIndex, locale.Country)
                                    colIndex += 1
                                    dataSheet.SetValueByAddress(rowIndex, colIndex, locale.Contact)
                                    colIndex += 1
                                    dataSheet.SetValueByAddress(rowIndex, colIndex, locale.TelNo)
                                    colIndex += 1
                                    dataSheet.SetValueByAddress(rowIndex, colIndex, locale.Email)
                                    colIndex += 1
                                    rowIndex += 1
                                Next
                            End If

                            ' The number advances only for listed companies, so it stays
                            ' consecutive.
                            no += 1
                        End If
                    Next

                    ' ReportBook supplies the file name given at construction; only the folder is
                    ' passed here.
                    rb.SaveAs(outputFolder)
                    If MessageBox.Show(getString("D0053M0003"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then

                        Dim list2 As New List(Of String)
                        ' The file is offered for opening only if it exists after saving; an empty
                        ' list makes RunApplication do nothing.
                        Dim filePath As String = System.IO.Path.Combine(outputFolder, rb.GetOutputFileName())
                        If File.Exists(filePath) Then
                            list2.Add(filePath)
                        End If
                        RunApplication(Me, list2, _excelProcessName)
                    End If
                Catch ex As Exception

                    ' Any failure while filling or saving shows a message built with the output
                    ' folder.
                    MessageBox.Show(String.Format(getString("D0013M0011"), outputFolder))
                Finally
                    rb.Close()
                End Try
            End If
        End Using
    End Sub
    ''' <summary>
    ''' One row of client or site data, from the import sheet or built from the screen by
    ''' validateInput. Every string starts as "" so the checks can call Trim on fields that were
    ''' never set.
    ''' </summary>
    Private Class ImportData
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Sheet row the data came from, used only for the line number in import error messages;
        ''' screen rows leave it at 0.
        ''' </summary>
        Public Property RowIndex As Integer = 0
        Public Property No As String = ""
        Public Property LocationsSitesFlag As String = ""
        Public Property CompanyName As String = ""
        Public Property Add1 As String = ""
        Public Property Add2 As String = ""
        Public Property Add3 As String = ""
        Public Property TownCity As String = ""
        Public Property County As String = ""
        Public Property PostCode As String = ""
        Public Property Country As String = ""
        Public Property Contact As String = ""
        Public Property TelNo As String = ""
        Public Property Email As String = ""

    End Class
    ''' <summary>
    ''' Checks rows in order and returns those that pass. The first failing rule per row, in this
    ''' order, is reported: empty number, duplicate client number, no client row for the number,
    ''' empty name, empty country. In import mode bad rows are shown with their line and skipped. In
    ''' screen mode all errors are shown and any error empties the result.
    ''' </summary>
    Private Function checkInputData(targetDatas As List(Of ImportData), Optional useScreen As Boolean = False) As List(Of ImportData)
        Dim retValue As New List(Of ImportData)
        Dim isError As Boolean = False
        For Each data As ImportData In targetDatas

            Dim title As String = String.Empty
            Dim msg As String = String.Empty

            If msg = String.Empty Then
                If String.IsNullOrEmpty(data.No.Trim) Then
                    msg = getString("D0025M0002")
                    title = getString("DO001O0027")
                End If
            End If
            ' Compares only against rows already accepted, so with two client rows numbered "3"
            ' the first passes and the second is reported.
            If msg = String.Empty Then
                If retValue.Where(Function(item) item.LocationsSitesFlag <> "1" AndAlso data.LocationsSitesFlag <> "1" AndAlso item.No = data.No).Any Then
                    msg = getString("D0025M0003")
                    title = getString("DO001O0027")
                End If
            End If
            ' Searches the whole input, so a site row whose number has no client row anywhere is
            ' reported.
            If msg = String.Empty Then
                If Not targetDatas.Where(Function(item) item.LocationsSitesFlag <> "1" AndAlso item.No = data.No).Any Then
                    msg = getString("D0025M0004")
                    title = getString("DO001O0028")
                End If
            End If
            ' In screen mode the title names the field: the company field for the client row and
            ' the site description for flagged rows.
            If msg = String.Empty Then
                If String.IsNullOrEmpty(data.CompanyName.Trim) Then
                    msg = getString("D0025M0002")
                    If useScreen Then
                        If String.IsNullOrEmpty(data.LocationsSitesFlag) Then
                            title = getString("D0025F0006")
                        Else
                            title = getString("D0025F0018")
                        End If
                    Else
                        title = "Name/Description"
                    End If
                End If
            End If
            If msg = String.Empty Then
                If String.IsNullOrEmpty(data.Country.Trim) Then
                    msg = getString("D0025M0002")
                    title = getString("DO001O0029")
                End If
            End If

            If msg = String.Empty Then
                retValue.Add(data)
            Else
                If useScreen Then
                    If Not String.IsNullOrEmpty(data.LocationsSitesFlag) Then
                        title = getString("D0025F0017") + " " + title
                    End If
                    MessageBox.Show(String.Format("[{0}]{1}{2}", title, Environment.NewLine, msg))
                    isError = True
                Else
                    MessageBox.Show(String.Format("Line {0}:[{1}]{2}{3}", data.RowIndex + 1, title, Environment.NewLine, msg))
                End If
            End If
        Next
        ' Screen mode accepts all rows or none, which validateInput relies on.
        If useScreen Then
            If isError Then
                retValue.Clear()
            End If
        End If
        Return retValue
    End Function

    ''' <summary>
    ''' Attaches Control_TextChanged to the form's text boxes, the country combo and the location
    ''' grid's row and cell events. Must be paired with RemoveHandlerControl, because attaching
    ''' twice would raise the handler twice.
    ''' </summary>
    Private Sub AddHandlerControl()

        ' Only direct children of the form are visited; a control inside a panel or group box
        ' would not get the handler.
        For Idx As Integer = 0 To Controls.Count - 1
            Dim ctrl As Control = Controls(Idx)
            Select Case True

                Case TypeOf ctrl Is TextBox
                    AddHandler ctrl.TextChanged, AddressOf Control_TextChanged
                Case TypeOf ctrl Is ComboBox

                    If ctrl.Name = _countryComboBox.Name Then
                        AddHandler ctrl.TextChanged, AddressOf Control_TextChanged
                    End If

                Case TypeOf ctrl Is DataGridView

                    ' The company grid is skipped, so selecting or sorting companies never marks
                    ' the form unsaved.
                    If ctrl.Name = _locationDataGrid.Name Then
                        Dim dataGridView1 As DataGridView = CType(ctrl, DataGridView)
                        AddHandler dataGridView1.RowsAdded, AddressOf Control_TextChanged
                        AddHandler dataGridView1.RowsRemoved, AddressOf Control_TextChanged
                        AddHandler dataGridView1.CellValueChanged, AddressOf Control_TextChanged
                    End If

            End Select

        Next

    End Sub
    ''' <summary>
    ''' Detaches exactly the handlers AddHandlerControl attaches, over the same direct children, so
    ''' code can fill controls without marking the form unsaved.
    ''' </summary>
    Private Sub RemoveHandlerControl()

        For Idx As Integer = 0 To Controls.Count - 1
            Dim ctrl As Control = Controls(Idx)
            Select Case True
                Case TypeOf ctrl Is TextBox

                    RemoveHandler ctrl.TextChanged, AddressOf Control_TextChanged

                Case TypeOf ctrl Is ComboBox

                    If ctrl.Name = _countryComboBox.Name Then
                        RemoveHandler ctrl.TextChanged, AddressOf Control_TextChanged
                    End If

                Case TypeOf ctrl Is DataGridView

                    If ctrl.Name = _locationDataGrid.Name Then
                        Dim dataGridView1 As DataGridView = CType(ctrl, DataGridView)
                        RemoveHandler dataGridView1.RowsAdded, AddressOf Control_TextChanged
                        RemoveHandler dataGridView1.RowsRemoved, AddressOf Control_TextChanged
                        RemoveHandler dataGridView1.CellValueChanged, AddressOf Control_TextChanged
                    End If

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Empties every direct-child text box, puts the country combo back on the default country and
    ''' removes all location rows. The company grid is not touched.
    ''' </summary>
    Private Sub clearContols()

        For Idx As Integer = 0 To Controls.Count - 1
            Dim ctrl As Control = Controls(Idx)
            Select Case True

                Case TypeOf ctrl Is TextBox
                    ctrl.Text = ""
                Case TypeOf ctrl Is ComboBox
                    If ctrl.Name = _countryComboBox.Name Then
                        Dim conti As ComboBox = ctrl
                        For Each d As DictionaryEntry In conti.Items
                            If d.Value = _defaultCountry Then
                                _countryComboBox.SelectedItem = d
                            End If
                        Next
                    End If
                Case TypeOf ctrl Is DataGridView

                    If ctrl.Name = _locationDataGrid.Name Then
                        Dim dataGridView1 As DataGridView = CType(ctrl, DataGridView)
                        dataGridView1.Rows.Clear()
                    End If

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Returns the names from the list that already exist as files in the folder.
    ''' </summary>
    Private Function GetUpdateOutputDocumentList(outputFolderPath As String, fileNameList As List(Of String)) As List(Of String)

        Dim list As New List(Of String)()
        For Each filename In fileNameList
            Dim filePath As String = IO.Path.Combine(outputFolderPath, filename)
            If System.IO.File.Exists(filePath) Then
                list.Add(filename)
            End If
        Next

        Return list


    End Function

    ''' <summary>
    ''' Returns the names that IsFileWrite reports as not writable; a name with no file counts as
    ''' writable and is not listed.
    ''' </summary>
    Private Function GetDontWriteOutputDocumentList(outputFolderPath As String, fileNameList As List(Of String)) As List(Of String)

        Dim list As New List(Of String)()
        For Each filename In fileNameList
            Dim filePath As String = IO.Path.Combine(outputFolderPath, filename)
            If Not Me.IsFileWrite(filePath) Then
                list.Add(filename)
            End If
        Next

        Return list

    End Function

    ''' <summary>
    ''' Returns the names whose files IsFileAlreadyOpen reports as locked.
    ''' </summary>
    Private Function GetUsingOutputDocumentList(outputFolderPath As String, fileNameList As List(Of String)) As List(Of String)

        Dim list As New List(Of String)()
        For Each filename In fileNameList
            Dim filePath As String = IO.Path.Combine(outputFolderPath, filename)
            If Me.IsFileAlreadyOpen(filePath) Then
                'エクセル等で開かれている
                list.Add(filename)
            End If
        Next

        Return list


    End Function
    ''' <summary>
    ''' Treats an existing file as open elsewhere when opening it for read and write throws an
    ''' IOException. A missing file, or any other exception, gives False.
    ''' </summary>
    Public Function IsFileAlreadyOpen(filePath As String) As Boolean
        Dim result As Boolean = False

        If File.Exists(filePath) Then
            Dim fs As FileStream = Nothing
            Try
                fs = File.Open(filePath, FileMode.Open, FileAccess.ReadWrite)
            Catch ex As IOException
                result = True
            Catch ex As Exception
            End Try

            ' A successful open is closed at once so the probe itself leaves no handle on the
            ' file.
            If Not (fs Is Nothing) Then
                Try
                    fs.Close()
                Catch ex As Exception
                End Try
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' An IOException or UnauthorizedAccessException on opening for writing marks the file
    ''' unwritable. A missing file returns True, and other exceptions leave it True. OpenWrite on
    ''' an existing file does not truncate it.
    ''' </summary>
    Public Function IsFileWrite(filePath As String) As Boolean
        Dim result As Boolean = True

        If File.Exists(filePath) Then
            Dim fs As FileStream = Nothing
            Try

                fs = File.OpenWrite(filePath)

            Catch ex As IOException
                result = False

            Catch ex As UnauthorizedAccessException
                result = False

            Catch ex As Exception

            End Try

            ' The stream from a successful open is closed straight away so the probe does not hold
            ' the file while the export writes it.
            If Not (fs Is Nothing) Then
                Try
                    fs.Close()
                Catch ex As Exception
                End Try
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Opens each file path with Process.Start, showing a wait cursor on the active form meanwhile.
    ''' The first failure is kept, later paths are still tried, and one message is shown at the end.
    ''' The cursor is restored on both paths.
    ''' </summary>
    Public Sub RunApplication(ownerForm As Form, filePathList As List(Of String), processName As String)

        If Not filePathList.Count = 0 Then

            ' The form that is active when the call starts is the one whose cursor changes, which
            ' need not be ownerForm.
            Dim after_form As Form = Form.ActiveForm
            Dim after_cursor As Cursor = Nothing
            If after_form IsNot Nothing Then
                '処理実行前に、最前面に来ているフォームのカーソルを待機中にする。
                after_cursor = after_form.Cursor
                after_form.Cursor = Cursors.WaitCursor
            End If

            Dim ex As Exception = Nothing
            Dim prc As Process = Nothing

            For Each targetPath As String In filePathList

                Try
                    ' For a document path, Process.Start opens it with its associated application
                    ' and may return Nothing when an already running process handles the request.
                    prc = Process.Start(targetPath)

                Catch ex1 As Exception

                    If ex Is Nothing Then ex = ex1
                End Try

            Next

            ' With no failure and no returned process, a running process with the given name is
            ' looked up instead.
            If ex Is Nothing Then
                '処理実行後の後片付け

                If prc Is Nothing Then
                    '既にアプリケーションが起動している場合
                    If Not processName Is Nothing AndAlso processName.Length <> 0 Then
                        Dim prcs As Process() = Process.GetProcessesByName(processName)
                        If prcs.Length <> 0 Then
                            prc = prcs(0)
                        End If
                    End If
                End If

                If Not after_form Is Nothing Then
                    after_form.Cursor = after_cursor
                End If
            Else
                '処理実行後の後片付け

                If Not after_form Is Nothing Then
                    after_form.Cursor = after_cursor
                End If

                '実行したアプリケーションの起動に失敗したのでエラー表示を行う。
                Dim rm As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
                Dim msg As String = String.Empty
                ' One failed path is named in the message; several paths share a general message.
                ' The first exception's text is appended after either.
                If filePathList.Count = 1 Then
                    msg = String.Format(rm.GetString("D0013M0014"), IO.Path.GetFileName(filePathList.Item(0)))
                Else
                    msg = rm.GetString("D0013M0015")
                End If

                If Not ex Is Nothing Then
                    msg &= ex.Message
                End If

                'アプリケーションの実行に失敗しました。
                MessageBox.Show(ownerForm, msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End If

    End Sub

    Private Sub _saveToolStripButton_EnabledChanged(sender As Object, e As EventArgs) Handles _saveToolStripButton.EnabledChanged

    End Sub
End Class
