' Exports the weather data held by the shared FixedDatas.WeatherData object to CSV files, written
' into a new numbered subfolder of a folder the user picks. An output-setting combo chooses one of
' four modes: template, all data, one country or one city. Its change handler enables the country
' and city combos and fills the city list, while the country and city handlers keep _selectCountry
' and _selectCity in step with the selections. The export handler reads those fields and writes
' one UTF-8 file per country/city pair under the ja-JP culture. Reset replaces the shared weather
' data object and reloads the country list.
Imports System.Collections.Generic
Imports System.IO
Public Class ExportWeatherDataDialog


    ' -----------------------------------------------------------------------------
    ' Constants
    ' -----------------------------------------------------------------------------
#Region "Constants"

    ''' <summary>
    ''' Extension added to every exported file name, both the template file and each Country_City
    ''' file.
    ''' </summary>
    Private Const _csvExtension As String = ".csv"
    ''' <summary>
    ''' Base name of the subfolder created for each export; a "(n)" suffix is added while that name
    ''' already exists.
    ''' </summary>
    Private Const _exportDataFolderName As String = "ExportWeatherData"
    ''' <summary>
    ''' Name of the file written in Template mode, giving Country_City.csv.
    ''' </summary>
    Private Const _templateFileName As String = "Country_City"

#End Region


    ' -----------------------------------------------------------------------------
    ' Member Variables
    ' -----------------------------------------------------------------------------
#Region "Member Variables"
    ''' <summary> Root interface. </summary>
    Private _root As IDialogArgs = Nothing

    ''' <summary> Weather data. </summary>
    Private _weatherData As FixedWeatherData = Nothing

    ''' <summary>
    ''' Maps each country name to its list of city names. It is taken from the weather data object,
    ''' fills the combos and drives the per-city export loops. It is replaced on reset together with
    ''' _weatherData.
    ''' </summary>
    Dim _weatherDataAreas As Dictionary(Of String, List(Of String)) = Nothing

    ''' <summary>
    ''' Values 0 to 3 follow the order in which SetOutputSettingComboBoxData adds the items, so the
    ''' combo's SelectedIndex is compared directly against them.
    ''' </summary>
    Private Enum SelectedOutputSettingIndex As Integer
        Template
        AllData
        Country
        City
    End Enum

    ''' <summary>
    ''' Country and city picked in the combos. The SelectedIndexChanged handlers update them, and
    ''' the Country and City export modes read them. _selectCity goes back to "" whenever a mode
    ''' without a city list is chosen.
    ''' </summary>
    Private _selectCountry As String = ""
    Private _selectCity As String = ""
    Private _selectOutputSetting As SelectedOutputSettingIndex = SelectedOutputSettingIndex.Template
#End Region


    ' -----------------------------------------------------------------------------
    ' Constructors/Disposers
    ' -----------------------------------------------------------------------------
#Region "Constructors/Disposers"

    ''' <summary>
    ''' The Constructor.
    ''' </summary>
    ''' <param name="root"></param>
    Public Sub New(ByVal root As IDialogArgs)
        MyBase.New(root)

        'Designerで生成
        InitializeComponent()

        'ToolStripは使用しないのでプロパティーをFalseにする
        _toolStrip1.Visible = False

        initializeWindow(Me)

        ' Output settings are loaded before the weather data fields are set. Selecting index 0
        ' fires the change handler, and its Template branch only touches the combos, so it needs
        ' no weather data yet.
        _root = root

        ' 出力設定コンボボックスデータを登録
        SetOutputSettingComboBoxData()

        '気象データを取得する
        _weatherData = FixedDatas.WeatherData
        _weatherDataAreas = _weatherData.WeatherDataArea

        '国コンボボックを登録する
        SetCountryComboBoxData()

    End Sub
#End Region

    ' -----------------------------------------------------------------------------
    ' Properties
    ' -----------------------------------------------------------------------------
#Region "Properties"
#End Region

    ' -----------------------------------------------------------------------------
    ' Functions
    ' -----------------------------------------------------------------------------
#Region "Functions"

    ''' <summary>
    ''' 出力設定コンボボックスデータを登録します
    ''' </summary>
    Private Sub SetOutputSettingComboBoxData()

        ' Items are added in enum order. Setting SelectedIndex to 0 selects Template and fires the
        ' change handler, which disables the country and city combos.
        _outputSettingComboBox.Items.Clear()
        _outputSettingComboBox.Items.Add(getString("D0120F0003"))
        _outputSettingComboBox.Items.Add(getString("D0120F0004"))
        _outputSettingComboBox.Items.Add(getString("D0120F0005"))
        _outputSettingComboBox.Items.Add(getString("D0120F0006"))

        _outputSettingComboBox.SelectedIndex = 0
    End Sub


    ''' <summary>
    ''' 国コンボボックスデータを登録します
    ''' </summary>
    Private Sub SetCountryComboBoxData()

        ' When the data holds no countries, the combo is left as it is and _selectCountry keeps
        ' its earlier value. Otherwise the keys are added in dictionary order and the first one is
        ' selected.
        If Not _weatherData.WeatherDataArea.Count = 0 Then
            _countryComboBox.Items.Clear()

            For Each key As String In _weatherData.WeatherDataArea.Keys.ToList()
                _countryComboBox.Items.Add(key)
            Next

            _countryComboBox.SelectedIndex = 0
            ' Stored here as well, so _selectCountry matches the first item right after loading.
            _selectCountry = CType(_countryComboBox.SelectedItem, String)

        End If

    End Sub


    ''' <summary>
    ''' 都市コンボボックスデータを登録します
    ''' </summary>
    Private Sub SetCityComboBoxData()

        ' Fills the city list for _selectCountry. A country name that is not in the dictionary
        ' leaves the combo and _selectCity untouched. Otherwise the first city is selected and
        ' stored.
        If _weatherDataAreas.ContainsKey(_selectCountry) Then
            _cityComboBox.Items.Clear()

            For Each city In _weatherDataAreas(_selectCountry)
                _cityComboBox.Items.Add(city)
            Next

            _cityComboBox.SelectedIndex = 0
            _selectCity = CType(_cityComboBox.SelectedItem, String)

        End If


    End Sub


    ''' <summary>
    ''' Tracks the chosen country. The city list is rebuilt only in City mode (index 3), because the
    ''' other modes keep it empty.
    ''' </summary>
    Private Sub CountryComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _countryComboBox.SelectedIndexChanged

        _selectCountry = CType(_countryComboBox.SelectedItem, String)
        If _outputSettingComboBox.SelectedIndex = 3 Then
            SetCityComboBoxData()
        End If

    End Sub

    Private Sub CityComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _cityComboBox.SelectedIndexChanged
        _selectCity = CType(_cityComboBox.SelectedItem, String)
    End Sub

    ''' <summary>
    ''' 出力設定に応じて国・都市コンボボックスを切り替えます
    ''' </summary>
    Private Sub _outputSettingComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _outputSettingComboBox.SelectedIndexChanged

        ' Template and AllData ignore both combos, and Country mode uses only the country combo;
        ' each of these three clears the city list and _selectCity. City mode enables both combos
        ' and loads the cities of the current country.
        Select Case _outputSettingComboBox.SelectedIndex
            Case SelectedOutputSettingIndex.Template
                _countryComboBox.Enabled = False
                _cityComboBox.Enabled = False
                _cityComboBox.Items.Clear()
                _selectCity = ""
            Case SelectedOutputSettingIndex.AllData
                _countryComboBox.Enabled = False
                _cityComboBox.Enabled = False
                _cityComboBox.Items.Clear()
                _selectCity = ""
            Case SelectedOutputSettingIndex.Country
                _countryComboBox.Enabled = True
                _cityComboBox.Enabled = False
                _cityComboBox.Items.Clear()
                _selectCity = ""
            Case SelectedOutputSettingIndex.City
                _countryComboBox.Enabled = True
                _cityComboBox.Enabled = True

                SetCityComboBoxData()
        End Select

    End Sub


#End Region


    ' -----------------------------------------------------------------------------
    ' Widget Events
    ' -----------------------------------------------------------------------------
#Region "Widget Events"

    ' Closeボタンのクリック.
    Private Sub _closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        Close()
    End Sub


    ' フォルダー指定ボタンのクリック.
    Private Sub _specifyFileButton_Click(sender As Object, e As EventArgs) Handles _specifyFolderButton.Click, _specifyFolderToolStripButton.Click
        ' The dialog is rooted at the desktop with C:\Windows preselected. Only an OK result
        ' copies the path into the folder text box, so cancelling keeps the previous value.
        Dim specifyFileDialog As New FolderBrowserDialog
        specifyFileDialog.RootFolder = System.Environment.SpecialFolder.Desktop
        specifyFileDialog.SelectedPath = "C:\Windows"
        specifyFileDialog.ShowNewFolderButton = True

        If specifyFileDialog.ShowDialog(Me) = DialogResult.OK Then

            _folderNameTextBox.Text = specifyFileDialog.SelectedPath
        End If
    End Sub

    Private Sub _exportToolStripButton_Click(sender As Object, e As EventArgs) Handles _exportToolStripButton.Click, _exportButton.Click


        ' Set only after a file has been written, so the completion message needs at
        ' least one file.
        Dim exportData As Boolean = False

        ' The export runs only when the text box names an existing folder. Otherwise the warning
        ' in the Else branch is shown and nothing is created.
        If Not _folderNameTextBox.Text = "" AndAlso Directory.Exists(_folderNameTextBox.Text) Then

            _exportingLabel.Text = "Exporting..."
            ' Refresh repaints the label at once, because the export that follows runs on the UI
            ' thread without yielding.
            _exportingLabel.Refresh()
            _progressBar.Visible = True
            _progressBar.Value = 0
            ' Maximum starts at 1. AllData adds each country's city count to it, while Country
            ' replaces it with the selected country's count.
            _progressBar.Maximum = 1

            Dim timeStamp As Integer = 0
            Dim exportTimeStamp As String = ""

            Dim createFilePath As String = Path.Combine(_folderNameTextBox.Text, _exportDataFolderName + exportTimeStamp)

            ' Picks the first free folder name. For example, if ExportWeatherData and
            ' ExportWeatherData(1) exist, timeStamp reaches 2 and ExportWeatherData(2) is created,
            ' so files never land in an earlier export's folder.
            While Directory.Exists(createFilePath)
                timeStamp += 1
                exportTimeStamp = "(" + timeStamp.ToString + ")"
                createFilePath = Path.Combine(_folderNameTextBox.Text, _exportDataFolderName + exportTimeStamp)
            End While
            Directory.CreateDirectory(createFilePath)

            ' 日本時間で扱う 
            Dim thisCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
            ' The culture is switched to ja-JP for the writes. The Finally block restores the
            ' saved culture even when a write throws.
            System.Globalization.CultureInfo.CurrentCulture = New System.Globalization.CultureInfo("ja-JP")

            Try
                Select Case _outputSettingComboBox.SelectedIndex

                    Case SelectedOutputSettingIndex.Template

                        Dim writeFilePath As String = Path.Combine(createFilePath, _templateFileName & _csvExtension)

                        'ファイルに書き込む
                        Using sr As StreamWriter = New StreamWriter(writeFilePath, True, System.Text.Encoding.UTF8)
                            ' The file opens in append mode, but the folder was just created, so
                            ' the file starts empty.
                            For Each lineData In _weatherData.CreateCsvTemplete()
                                sr.WriteLine(lineData)
                            Next
                        End Using

                        exportData = True


                    Case SelectedOutputSettingIndex.AllData
                        ' Example: two countries with 3 and 2 cities raise Maximum from 1 to 6;
                        ' the five increments below then leave Value at 5.
                        For Each Country In _weatherData.WeatherDataArea.Keys.ToList()
                            _progressBar.Maximum += _weatherDataAreas(Country).Count
                        Next

                        'データ内にある出力対象を全件出力
                        For Each Country In _weatherData.WeatherDataArea.Keys.ToList()
                            For Each City In _weatherDataAreas(Country)


                                Dim exportYearlyData = _weatherData.GetWeatherData(Country, City)
                                ' A pair with no stored data shows an information message with $1
                                ' and $2 replaced by country and city. No file is written for that
                                ' pair, and the loop goes on to the next city.
                                If exportYearlyData Is Nothing Then
                                    MessageBox.Show(getString("D0120M0004").Replace("$1", Country).Replace("$2", City),
                                                    Application.ProductName,
                                                    MessageBoxButtons.OK,
                                                    MessageBoxIcon.Information)

                                Else
                                    ' Files are named from the dictionary key and city, so country
                                    ' A with city B gives A_B.csv.
                                    Dim writeFile As String = Country + "_" + City + _csvExtension
                                    Dim writeFilePath As String = Path.Combine(createFilePath, writeFile)
                                    'ファイルに書き込む
                                    Using sr As StreamWriter = New StreamWriter(writeFilePath, True, System.Text.Encoding.UTF8)
                                        For Each lineData In _weatherData.ConvertWeatherDataToExportData(exportYearlyData)
                                            sr.WriteLine(lineData)
                                        Next
                                    End Using


                                    exportData = True

                                    ' Value is raised only while it is below Maximum, since a
                                    ' ProgressBar throws when Value is set above Maximum.
                                    If _progressBar.Maximum > _progressBar.Value Then
                                        _progressBar.Value += 1
                                        _progressBar.Refresh()
                                    End If

                                End If

                            Next
                        Next


                    Case SelectedOutputSettingIndex.Country

                        'データ内にある選択国の出力対象を全件出力
                        If _weatherDataAreas.ContainsKey(_selectCountry) Then

                            ' Here Maximum equals the city count, so the guard below lets Value
                            ' reach exactly that count.
                            _progressBar.Maximum = _weatherDataAreas(_selectCountry).Count

                            For Each city In _weatherDataAreas(_selectCountry)

                                Dim exportYearlyData = _weatherData.GetWeatherData(_selectCountry, city)
                                If exportYearlyData Is Nothing Then
                                    MessageBox.Show(getString("D0120M0004").Replace("$1", _selectCountry.ToString).Replace("$2", city),
                                                    Application.ProductName,
                                                    MessageBoxButtons.OK,
                                                    MessageBoxIcon.Information)

                                Else
                                    Dim writeFile As String = _selectCountry + "_" + city + _csvExtension
                                    Dim writeFilePath As String = Path.Combine(createFilePath, writeFile)
                                    'ファイルに書き込む
                                    Using sr As StreamWriter = New StreamWriter(writeFilePath, True, System.Text.Encoding.UTF8)
                                        For Each lineData In _weatherData.ConvertWeatherDataToExportData(exportYearlyData)
                                            sr.WriteLine(lineData)
                                        Next
                                    End Using

                                    exportData = True

                                    If _progressBar.Maximum > _progressBar.Value Then
                                        _progressBar.Value += 1
                                        _progressBar.Refresh()
                                    End If


                                End If

                            Next

                        End If



                    Case SelectedOutputSettingIndex.City

                        'データ内にある選択国、選択都市の出力対象を出力する。

                        Dim exportYearlyData = _weatherData.GetWeatherData(_selectCountry, _selectCity)
                        ' Uses the stored country and city. A missing pair shows the same
                        ' information message, writes nothing and skips the completion message.
                        If exportYearlyData Is Nothing Then

                            MessageBox.Show(getString("D0120M0004").Replace("$1", _selectCountry.ToString).Replace("$2", _selectCity.ToString),
                                            Application.ProductName,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Information)
                        Else
                            Dim writeFile As String = _selectCountry + "_" + _selectCity + _csvExtension
                            Dim writeFilePath As String = Path.Combine(createFilePath, writeFile)
                            'ファイルに書き込む
                            Using sr As StreamWriter = New StreamWriter(writeFilePath, True, System.Text.Encoding.UTF8)
                                For Each lineData In _weatherData.ConvertWeatherDataToExportData(exportYearlyData)
                                    sr.WriteLine(lineData)
                                Next
                            End Using

                            exportData = True

                        End If


                End Select

            Finally
                ' カルチャ情報を元に戻す
                System.Globalization.CultureInfo.CurrentCulture = thisCulture
            End Try

            ' The progress UI is hidden only after the Try block completes. If a write throws, the
            ' exception leaves the handler once Finally has restored the culture, so these lines
            ' do not run.
            _exportingLabel.Text = ""
            _progressBar.Visible = False

            If exportData Then

                MessageBox.Show(getString("D0120M0001"),
                                Application.ProductName,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information)

            End If

        Else
            MessageBox.Show(getString("D0120M0000"),
                            Application.ProductName,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation)
        End If

    End Sub


    ' 初期値に戻すボタンのクリック.
    Private Sub _resetToDefaultsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _resetToDefaultsButton.Click

        ' Asks for confirmation first; Cancel leaves the data and the dialog unchanged.
        Dim result As DialogResult = MessageBox.Show(getString("D0120M0002"),
                                                     Application.ProductName,
                                                     MessageBoxButtons.OKCancel,
                                                     MessageBoxIcon.Exclamation)

        If result = System.Windows.Forms.DialogResult.OK Then

            ' Deletes the folder of imported data and replaces the shared instance in FixedDatas,
            ' so later readers of FixedDatas.WeatherData get the new object. This dialog's two
            ' references are then refreshed before the countries are reloaded.
            _weatherData.DeleteImportDataSavingFolder()

            ' 気象データシングルトンのインスタンスを生成しなおす
            FixedDatas.WeatherData = New FixedWeatherData
            _weatherData = FixedDatas.WeatherData
            _weatherDataAreas = _weatherData.WeatherDataArea

            '国コンボボックを登録する
            SetCountryComboBoxData()
            'すべてのフォーム設定を初期値に戻しました
            MessageBox.Show(getString("D0120M0003"),
                            Application.ProductName,
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Asterisk)

        End If

    End Sub

#End Region

End Class
