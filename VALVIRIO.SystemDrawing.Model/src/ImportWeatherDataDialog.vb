' Code-behind for a dialog that imports one year of hourly dry-bulb temperatures (DBT) for a
' chosen country and city. The country and city lists come from the shared FixedDatas.WeatherData.
' On import, the file named in the text box is read and checked row by row against an expected
' month/day/hour sequence. Valid rows are reformatted and written to a per-location CSV in the
' import folder. After a successful import or a reset, the shared weather data object is rebuilt
' and the cached fields and lists are refreshed from it.
Imports VALVIRIO.CadDrawing.Model
Imports VALVIRIO.Common.Utility
Imports VALVIRIO.DrawingObjects.Model


Public Class ImportWeatherDataDialog
    Inherits DialogBaseBase

#Region "定数宣言"
    '''<summary>取込ファイル名ヘッダー部分</summary>
    Private Const _importFileNameHeader As String = "999_ImportData_"

    '''<summary>CSV拡張子</summary>
    Private Const _csvExtension As String = ".csv"

    '''<summary>月、日、時、DBT各データ番号</summary>
    Private Enum ImportDataPartNumber
        ''' <summary>
        ''' Zero-based column positions in one tab-split data row: month, day, hour, then the DBT
        ''' value.
        ''' </summary>
        Month = 0
        Day = 1
        Hour = 2
        DBT = 3
    End Enum

    '''<summary>登録設定インデックス</summary>
    Private Enum ImportSettingIndex
        Update = 0
        Create = 1
    End Enum
#End Region


#Region "変数宣言"
    Private _root As IDialogArgs = Nothing
    Private _weatherData As FixedWeatherData = Nothing
    ''' <summary>
    ''' Maps each country name to its list of city names; the country combo shows the keys and the
    ''' city combo shows the list for _selectCountry.
    ''' </summary>
    Private _weatherDataAreas As Dictionary(Of String, List(Of String)) = Nothing
    Private _selectCountry As String = ""
    Private _selectCity As String = ""
#End Region


    Sub New(ByVal root As IDialogArgs)
        MyBase.New(root)

        InitializeComponent()

        ' The toolbar is hidden, but its buttons stay wired to the same Click handlers as the
        ' regular buttons below.
        Me.ToolStrip1.Visible = False

        MyBase.initializeWindow(Me)

        _root = root

        ' The dialog caches the shared instance, so every place that replaces
        ' FixedDatas.WeatherData must also reassign these two fields.
        _weatherData = FixedDatas.WeatherData
        _weatherDataAreas = _weatherData.WeatherDataArea

        '国データの選択リストデータ設定
        SetCountryComboBoxData()
    End Sub


    ''' <summary>
    ''' 国選択リストデータ設定
    ''' </summary>
    Private Sub SetCountryComboBoxData()
        ' A non-zero Count converts to True, so an empty area map leaves both combos unchanged.
        If _weatherData.WeatherDataArea.Count() Then
            _countryComboBox.Items.Clear()
            For Each _countryData In _weatherData.WeatherDataArea.Keys.ToList
                _countryComboBox.Items.Add(_countryData)
            Next
            ' Selecting index 0 raises SelectedIndexChanged, so the city list is refilled for the
            ' first country as part of this call.
            _countryComboBox.SelectedIndex = 0
            _selectCountry = _countryComboBox.SelectedItem
        End If
    End Sub


    ''' <summary>
    ''' 都市選択リストデータ設定
    ''' </summary>
    Private Sub SetCityComboBoxData()
        ' An unknown country, such as an empty selection, leaves the city combo as it was instead
        ' of clearing it.
        If _weatherDataAreas.ContainsKey(_selectCountry) Then
            _cityComboBox.Items.Clear()
            For Each _cityData In _weatherDataAreas.Item(_selectCountry)
                _cityComboBox.Items.Add(_cityData)
            Next
            _cityComboBox.SelectedIndex = 0
            _selectCity = _cityComboBox.SelectedItem
        End If
    End Sub


    ''' <summary>
    ''' A country change always resets the city choice to that country's first city through
    ''' SetCityComboBoxData.
    ''' </summary>
    Private Sub CountryComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _countryComboBox.SelectedIndexChanged
        _selectCountry = _countryComboBox.SelectedItem
        SetCityComboBoxData()
    End Sub

    Private Sub CityComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _cityComboBox.SelectedIndexChanged
        _selectCity = _cityComboBox.SelectedItem
    End Sub


    Private Sub _closeButton_Click(sender As Object, e As EventArgs) Handles _closeButton.Click
        Me.Close()
    End Sub

    Private Sub _specifyFileButton_Click(sender As Object, e As EventArgs) Handles _specifyFileToolStripButton.Click, _specifyFileButton.Click
        Dim _fileOpenDialog As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        _fileOpenDialog.Filter = Me.getString("D0119M0000") + "(*.csv)|*.csv"
        If _fileOpenDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Me._fileNameTextBox.Text = _fileOpenDialog.FileName
        End If
    End Sub

    Private Sub _importToolStripButton_Click(sender As Object, e As EventArgs) Handles _importToolStripButton.Click, _importButton.Click
        '国名もしくは都市名に禁則文字が含まれていないか確認し、含まれていたらメッセージ表示
        Dim _fileNameInvalidChars = System.IO.Path.GetInvalidFileNameChars()
        ' The country and city texts become part of the output file name, so any character that is
        ' invalid in a file name blocks the whole import.
        If _countryComboBox.Text.IndexOfAny(_fileNameInvalidChars) < 0 AndAlso _cityComboBox.Text.IndexOfAny(_fileNameInvalidChars) < 0 Then

            '指定された参照ファイル（CSVファイル）の存在確認
            If Not _fileNameTextBox.Text = "" AndAlso System.IO.File.Exists(_fileNameTextBox.Text) Then

                '参照ファイルパス取得
                Dim _sourceCsvFilePath As String = _fileNameTextBox.Text
                '参照ファイルから読込んだ一行データ格納用
                Dim _readLineData As String = ""
                '参照ファイル読込みデータ格納配列
                Dim _sourceFileData As System.Collections.ArrayList = New System.Collections.ArrayList
                '天気データ出力用配列
                Dim _dataRecords As List(Of String) = New List(Of String)

                '現在の言語指定解析用にCultureInfoをいったん保存
                Dim _currentCultureBack As Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
                '言語指定を日本語に設定
                System.Globalization.CultureInfo.CurrentCulture = New System.Globalization.CultureInfo("ja-JP")

                ' The Finally restores the original culture on every exit, including the early
                ' Exit Sub paths and exceptions.
                Try

                    'ファイル選択で指定された参照ファイルを読込
                    Using _sr As IO.StreamReader = New System.IO.StreamReader(_sourceCsvFilePath, System.Text.Encoding.GetEncoding("Shift_Jis"))

                        '最初の行は見出し行のため、読込みを実施
                        _readLineData = _sr.ReadLine()
                        '一旦、ReadLineは実施しているため、値がnothingになるまでループ
                        While _readLineData IsNot Nothing
                            ' Every line is buffered, including the heading line at index 0, so
                            ' the loop below starts at 1.
                            _sourceFileData.Add(_readLineData)
                            _readLineData = _sr.ReadLine()
                        End While

                    End Using

                    'データごとのエラーフラグ
                    Dim _dataErrorFlag As Boolean = False
                    '区切り文字
                    Dim _delimiter As Char = ControlChars.Tab

                    '１行分の月日時DBT値格納用
                    Dim _currentMonth As Integer = 1
                    Dim _currentDay As Integer = 1
                    Dim _currentHour As Integer = 0
                    Dim _dbtValue As Decimal = 0

                    '1年分単位のデータであるか確認するために判定するデータの各値を格納しておくパス
                    Dim _checkImportMonth As Integer = 1
                    Dim _checkImportDay As Integer = 1
                    Dim _checkImportHour As Integer = 0

                    ' A file with only a heading line, or an empty file, has no data rows.
                    If _sourceFileData.Count() < 2 Then
                        '読込んだファイル行数が2行に満たない場合は、取込みエラーとして処理終了
                        MessageBox.Show(Me.getString("D0119M0001"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    Else
                        '※1行目は見出し行のため、2行目から確認する
                        For _fileDataIndex As Integer = 1 To _sourceFileData.Count() - 1

                            '配列内のデータを1行単位で取得
                            _readLineData = _sourceFileData.Item(_fileDataIndex)
                            ' Rows are split on tab, not comma, even though the file has a .csv
                            ' extension; any other column count is rejected.
                            Dim _dataParts As String() = _readLineData.Split(New Char() {_delimiter})

                            '配列の確認（１行の配列数が4でない場合はエラーとする。vbTabでの区切り確認）
                            If _dataParts.Count() <> 4 Then _dataErrorFlag = True

                            '１行分の月日時DBTがInteger値に変換できること
                            If Not _dataErrorFlag AndAlso Integer.TryParse(_dataParts(ImportDataPartNumber.Month), _currentMonth) AndAlso Integer.TryParse(_dataParts(ImportDataPartNumber.Day), _currentDay) AndAlso Integer.TryParse(_dataParts(ImportDataPartNumber.Hour), _currentHour) AndAlso Decimal.TryParse(_dataParts(ImportDataPartNumber.DBT), _dbtValue) Then

                                '28日まで設定後、2月に1での設定も認める
                                If _checkImportMonth = 2 AndAlso _checkImportDay = 29 AndAlso _currentMonth = 3 AndAlso _currentDay = 1 Then
                                    _checkImportMonth = 3
                                    _checkImportDay = 1
                                End If

                                '1年分のデータの連続性データ確認
                                If _checkImportMonth <> _currentMonth OrElse _checkImportDay <> _currentDay OrElse _checkImportHour <> _currentHour Then _dataErrorFlag = True
                                'DBT値が範囲内にあるか確認
                                If Not -99.9 <= _dbtValue OrElse Not _dbtValue <= 99.9 Then _dataErrorFlag = True

                                '月ごとの日数をセット
                                Dim _maxDayOfMonth As Integer = 31
                                Select Case _currentMonth
                                    Case 2
                                        _maxDayOfMonth = 29
                                    Case 4, 6, 9, 11
                                        _maxDayOfMonth = 30
                                    Case Else
                                        _maxDayOfMonth = 31
                                End Select

                                '1データ確認後次データの確認用データをカウントアップ
                                _checkImportHour += 1
                                If _checkImportHour > 23 Then
                                    _checkImportHour = 0
                                    _checkImportDay += 1
                                    If _checkImportDay > _maxDayOfMonth Then
                                        _checkImportDay = 1
                                        _checkImportMonth += 1
                                    End If
                                End If
                            Else
                                ' Reached when any field fails to parse, or when the column count
                                ' was already wrong.
                                _dataErrorFlag = True
                            End If

                            'データエラーがある場合は取込み中止
                            If _dataErrorFlag Then
                                '1件でも形式が違っていたら、取込みエラーとして処理終了
                                MessageBox.Show(Me.getString("D0119M0001"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Exit Sub
                            End If

                            '出力用データ作成
                            Dim _outputData As String = _currentMonth.ToString("00") + "-" + _currentDay.ToString("00") + " " +
                                                         _currentHour.ToString("00") + ":00" + ";" + _dbtValue.ToString("0.0").PadLeft(5)

                            '出力データの集約
                            _dataRecords.Add(_outputData)

                        Next

                        ' After the 12-31 hour 23 row the expected position rolls over to month 13.
                        If _checkImportMonth <> 13 OrElse _checkImportDay <> 1 OrElse _checkImportHour <> 0 Then
                            MessageBox.Show(Me.getString("D0119M0001"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If

                        '-- 登録先フォルダ存在チェック
                        Dim _importFolderPath As String = _weatherData.ImportDataSavingFloderPath
                        If Not System.IO.File.Exists(_importFolderPath) Then
                            System.IO.Directory.CreateDirectory(_importFolderPath)
                        End If

                        '-- 登録データのフォルダ、ファイル名
                        Dim _importFileName As String = _importFileNameHeader + _countryComboBox.Text + "_" + _cityComboBox.Text + _csvExtension
                        Dim _importCsvFilePath As String = System.IO.Path.Combine(_importFolderPath, _importFileName)

                        '全く同一名前のファイルが存在する場合は、ファイルの上書きはないため、ここで存在していればファイル削除しておく
                        If System.IO.File.Exists(_importCsvFilePath) Then System.IO.File.Delete(_importCsvFilePath)

                        '読込んだデータを保存用CSVファイルに記述
                        Using _sw As System.IO.StreamWriter = New System.IO.StreamWriter(_importCsvFilePath, True, System.Text.Encoding.UTF8)

                            For Each _dataRecord In _dataRecords
                                _sw.WriteLine(_dataRecord)
                            Next

                        End Using

                        '再定義
                        FixedDatas.WeatherData = New FixedWeatherData()

                        '再定義した為、改めて再定義したデータを持つ family固定値データ取得
                        _weatherData = FixedDatas.WeatherData
                        _weatherDataAreas = _weatherData.WeatherDataArea

                        '国データの選択リストデータ設定
                        SetCountryComboBoxData()

                        MessageBox.Show(Me.getString("D0119M0002"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If

                Finally
                    '言語指定を元に戻す
                    Global.System.Globalization.CultureInfo.CurrentCulture = _currentCultureBack
                End Try

            Else
                ' Shown when the path box is empty or names a file that does not exist.
                MessageBox.Show(Me.getString("D0119M0003"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

        Else
            ' Shown when the country or city text contains a character that cannot appear in a
            ' file name.
            MessageBox.Show(Me.getString("D0119M0004"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Sub

    ''' <summary>
    ''' 初期値に戻すボタンを押したときの処理
    ''' （取込みを行った開発データは消去する）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _resetToDefaultsButton_Click(sender As Object, e As EventArgs) Handles _resetToDefaultsButton.Click

        ' Nothing is deleted unless the user confirms with OK.
        If MessageBox.Show(Me.getString("D0120M0002"), Application.ProductName,
                           MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.OK Then

            'データの再定義を行う前に保存してあるインポート用フォルダ、ファイルを削除
            _weatherData.DeleteImportDataSavingFolder()

            '再定義
            FixedDatas.WeatherData = New FixedWeatherData()

            '再定義した為、改めて再定義したデータを持つ family固定値データ取得
            _weatherData = FixedDatas.WeatherData
            ' As after an import, the cached references must follow the new shared instance before
            ' the combos are refilled.
            _weatherDataAreas = _weatherData.WeatherDataArea

            '国データの選択リストデータ設定
            SetCountryComboBoxData()

            MessageBox.Show(Me.getString("D0120M0003"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

        End If

    End Sub

End Class
