' Builds the list of cities that have hourly outdoor-temperature CSV files, taken from the
' application's WeatherData folder plus the user's Documents\Selection Tool\Weather Data import
' folder, and groups them by the area and country parts of their underscore-separated names.
' GetWeatherData loads one city's file into a month → day → hour temperature table and also keeps
' a flat map keyed by DateInfo. GetOutdoorTempMinAndMax reduces such a table to its extremes.
' Other members produce tab-separated template or export lines, delete the import folder, and
' decrypt an AES file with a password-derived key.
Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports Belnedex.ExBook.EC

''' <summary>
''' 固定値都市別外気条件データクラス
''' </summary>
''' <remarks></remarks>
Public Class FixedWeatherData

    ''' <summary>
    ''' 気象データフォルダ名
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _weatherDataFolder As String = "WeatherData"

    ''' <summary>
    ''' CSV拡張子
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _csvExtension As String = ".csv"

    ''' <summary>
    ''' 解答化パスワード
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _decryptionPassWord As String = "<decryption-password>"

    ''' <summary>
    ''' dat拡張子
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _datExtension As String = ".dat"

    ''' <summary>
    ''' インポートデータ保存フォルダ名(Selection Tool）
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _importFolderName1 As String = "Selection Tool"

    ''' <summary>
    ''' インポートデータ保存フォルダ名(Weather Data）
    ''' </summary>
    ''' <remarks></remarks>
    Private Const _importfolderName2 As String = "Weather Data"

    ''' <summary>
    ''' アプリケーションスタートアップパス
    ''' </summary>
    ''' <remarks></remarks>
    Private _applicationStartUpPath As String = ""

    ''' <summary>
    ''' CSVファイル
    ''' </summary>
    ''' <remarks></remarks>
    Private _csvFiles As List(Of String) = Nothing

    ''' <summary>
    ''' Names, without extension, of the CSV files in the import folder. It stays Nothing when that
    ''' folder holds none or when the bundled folder is empty, and every name in it is also in
    ''' _csvFiles.
    ''' </summary>
    Private _importCsvFiles As List(Of String) = Nothing

    ''' <summary>
    ''' 地域に対してのデータ保有国
    ''' </summary>
    ''' <remarks></remarks>
    Private _weatherDataArea As Dictionary(Of String, List(Of String)) = Nothing

    ''' <summary>
    ''' 温度データ
    ''' </summary>
    ''' <remarks></remarks>
    Private _temperature As Dictionary(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal))) = Nothing

    ''' <summary>
    ''' 月・日・時刻に対しての温度データ
    ''' </summary>
    ''' <remarks></remarks>
    Private _anotherTemperatureData As Dictionary(Of DateInfo, Decimal) = Nothing

    ''' <summary>
    ''' ファイルの名前部分番号
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum FilePartNumber

        ''' <summary>
        ''' シリアル番号
        ''' </summary>
        ''' <remarks></remarks>
        SerialNumber

        ''' <summary>
        ''' 地域
        ''' </summary>
        ''' <remarks></remarks>
        Area

        ''' <summary>
        ''' 国
        ''' </summary>
        ''' <remarks></remarks>
        Country

        ''' <summary>
        ''' 都市
        ''' </summary>
        ''' <remarks></remarks>
        City

    End Enum

    ''' <summary>
    ''' データ部分の番号
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum DataPartNumber

        ''' <summary>
        ''' 日時
        ''' </summary>
        ''' <remarks></remarks>
        DateAndTime

        ''' <summary>
        ''' 温度
        ''' </summary>
        ''' <remarks></remarks>
        Temperature

    End Enum

    ' 温度データ DateInfo
    ''' <summary>
    ''' 日付情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure DateInfo

        ''' <summary>
        ''' 月
        ''' </summary>
        ''' <remarks></remarks>
        Public Month As Integer

        ''' <summary>
        ''' 日
        ''' </summary>
        ''' <remarks></remarks>
        Public Day As Integer

        ''' <summary>
        ''' 時間
        ''' </summary>
        ''' <remarks></remarks>
        Public Time As Integer

    End Structure

    ''' <summary>
    ''' 最大及び最小温度値
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure TemperatureValue

        ''' <summary>
        ''' 最小温度
        ''' </summary>
        ''' <remarks></remarks>
        Public MinTemperature As Decimal

        ''' <summary>
        ''' 最大温度
        ''' </summary>
        ''' <remarks></remarks>
        Public MaxTemperature As Decimal

    End Structure

    ''' <summary>
    ''' 地域、国、都市列挙用
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property WeatherDataArea As Dictionary(Of String, List(Of String))
        Get
            ' Areas mapped to their sorted country lists; the dictionary stays empty when no
            ' bundled CSV files were found.
            Return _weatherDataArea
        End Get
    End Property

    ' [0613]固定値都市別データ対応
    ' <GET>　温度データ
    ' <GET>　月(Integer)を Key に
    ' <GET>　日・時刻別の Dictionary を Value に
    ''' <summary>
    ''' 月・日・時刻別の温度データ
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Temperature As Dictionary(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal)))
        Get
            ' The same object that GetWeatherData last returned, or Nothing until the first call.
            Return _temperature
        End Get
    End Property

    ''' <summary>
    ''' 別途追加、日付に対しての温度データ追加
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AnotherTemperatureData As Dictionary(Of DateInfo, Decimal)
        Get
            ' Flat form of the same readings, keyed by month, day and hour. It is Nothing before
            ' the first GetWeatherData call and replaced on each call.
            Return _anotherTemperatureData
        End Get
    End Property

    '''<summary>インポートデータ保存フォルダ </summary>
    '''
    Protected _importDataSavingFloderPath As String = ""

    Public ReadOnly Property ImportDataSavingFloderPath As String
        Get
            Return _importDataSavingFloderPath
        End Get
    End Property
    '''<summary>テンポラリ </summary>
    '''
    Protected _temporaryFiles As TemporaryFiles = Nothing

#Region " コンストラクタ "

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' データ保有地域国,都市
        _weatherDataArea = New Dictionary(Of String, List(Of String))

        ' Environment.SpecialFolder.Personal is the user's Documents folder, so imported data is
        ' kept per user, apart from the installation folder.
        Dim myDocumentPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

        _importDataSavingFloderPath = Path.Combine(myDocumentPath, _importFolderName1, _importfolderName2)

        Dim importDatCsvFilePaths As String() = New String() {}

        ' A missing import folder leaves the empty array, so no imported names are added.
        If Directory.Exists(_importDataSavingFloderPath) Then importDatCsvFilePaths = Directory.GetFiles(_importDataSavingFloderPath, "*.csv")

        ' アプリケーションスタートアップパス
        _applicationStartUpPath = My.Application.Info.DirectoryPath

        Dim csvFilePath = Path.Combine(FixedDatas.Application_StartupPath, _weatherDataFolder)
        Dim files As String() = New String() {}

        ' データディレクトリが存在する場合のみ実施
        If Directory.Exists(csvFilePath) Then files = Directory.GetFiles(csvFilePath, "*.csv")

        ' Imported names are collected only when at least one bundled CSV exists. With none,
        ' _csvFiles and _importCsvFiles stay Nothing and _weatherDataArea stays empty, and
        ' GetWeatherData needs _csvFiles filled here.
        If files.Length > 0 Then
            '都市名を記録
            _csvFiles = New List(Of String)

            ' CSVファイル名格納処理
            For Each fileName As String In files
                _csvFiles.Add(Path.GetFileNameWithoutExtension(fileName))
            Next

            If importDatCsvFilePaths.Length > 0 Then

                _importCsvFiles = New List(Of String)

                For Each filePath As String In importDatCsvFilePaths
                    ' Imported names go into both lists: into _csvFiles so they appear in the area
                    ' grouping, and into _importCsvFiles so GetWeatherData can prefer them. A name
                    ' present in both folders appears twice in _csvFiles, which GetAreaData
                    ' absorbs because it skips repeated countries.
                    _csvFiles.Add(Path.GetFileNameWithoutExtension(filePath))
                    _importCsvFiles.Add(Path.GetFileNameWithoutExtension(filePath))
                Next

            End If

            GetAreaData()

        End If

    End Sub

#End Region

#Region " 地域区分毎の地域と都市を抽出 "

    ''' <summary>
    ''' 地域区分毎の地域と都市を抽出
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetAreaData()

        Dim csvFileNameSplit As String() = New String() {}
        Dim area As String = ""
        Dim country As String = ""
        Dim countryList As List(Of String) = New List(Of String)
        ' SortedDictionary keeps the areas in key order, so copying it afterwards fills
        ' _weatherDataArea area by area in sorted order.
        Dim sortedDictionaryData As New SortedDictionary(Of String, List(Of String))

        ' 一旦地域をソート
        For i = 0 To _csvFiles.Count - 1
            ' File names are split on underscores, and parts 2 and 3 are taken as area and
            ' country. For example "001_X_Europe_France_Paris" gives area "Europe" and country
            ' "France". A name with fewer than four parts throws IndexOutOfRangeException.
            csvFileNameSplit = _csvFiles(i).Split("_"c)
            area = csvFileNameSplit(2)
            country = csvFileNameSplit(3)

            ' The first file seeds the initial countryList; each later file either extends an
            ' existing area's list or starts a new one.
            If i = 0 Then
                countryList.Add(country)
                sortedDictionaryData.Add(area, countryList)
            Else
                If sortedDictionaryData.ContainsKey(area) Then
                    ' Repeated countries are skipped, and the list is re-sorted after each new one
                    ' so every area's countries stay in order.
                    If Not sortedDictionaryData(area).Contains(country) Then
                        sortedDictionaryData(area).Add(country)
                        '国別にソート入りなおし
                        sortedDictionaryData(area).Sort()
                    End If
                Else
                    countryList = New List(Of String)
                    countryList.Add(country)
                    sortedDictionaryData.Add(area, countryList)
                End If
            End If
        Next


        For Each setWeatherData As KeyValuePair(Of String, List(Of String)) In sortedDictionaryData
            ' The same List instances are stored rather than copies, so the per-area lists in
            ' WeatherDataArea are the ones built above.
            _weatherDataArea.Add(setWeatherData.Key, setWeatherData.Value)
        Next

    End Sub

#End Region

#Region " 固定値都市別外気データ取得 "

    ''' <summary>
    ''' 固定値都市別外気データ取得
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetWeatherData(country As String, city As String) As Dictionary(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal)))

        Dim weatherDataFilename As String = ""
        ' Both result tables are replaced on every call, so Temperature and AnotherTemperatureData
        ' reflect the last request. When no file name matches, both are left empty and the empty
        ' table is returned.
        _temperature = New Dictionary(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal)))

        _anotherTemperatureData = New Dictionary(Of DateInfo, Decimal)

        ''対象となるファイル名取得
        For Each fileName As String In _csvFiles
            ' The test is a case-sensitive substring match, and the first name containing both the
            ' country and the city text is taken.
            If (fileName.IndexOf(country) >= 0) AndAlso (fileName.IndexOf(city) >= 0) Then
                weatherDataFilename = fileName
                Exit For
            End If
        Next

        ' The import list is scanned after the bundled list, so a matching imported name replaces
        ' the bundled match.
        If _importCsvFiles IsNot Nothing Then

            For Each fileName As String In _importCsvFiles
                If (fileName.IndexOf(country) >= 0) AndAlso (fileName.IndexOf(city) >= 0) Then
                    weatherDataFilename = fileName
                    Exit For
                End If
            Next
        End If

        If weatherDataFilename.Length > 0 Then
            'アプリケーションパスの取得
            Dim weatherDataPath As String = Path.Combine(_applicationStartUpPath, _weatherDataFolder, weatherDataFilename + _csvExtension)

            Dim importDataPath As String = Path.Combine(_importDataSavingFloderPath, weatherDataFilename + _csvExtension)

            ' A file of the chosen name in the import folder takes precedence over the bundled
            ' one, even when the name came from the bundled list.
            If File.Exists(importDataPath) Then weatherDataPath = importDataPath

            ' (3)読み込み文字列格納変数
            Dim readItem As String = ""
            Dim list As New ArrayList

            'ファイルが存在しない場合Nothingを返す
            If Not File.Exists(weatherDataPath) Then
                ' A matched name whose file exists in neither folder returns Nothing rather than
                ' an empty table, so callers must handle both results.
                Return Nothing
            Else
                'ファイル読込
                Using sr As StreamReader = New StreamReader(weatherDataPath, System.Text.Encoding.GetEncoding("Shift_Jis"))
                    ' The whole file is read as Shift_JIS text before parsing, and every line,
                    ' including the first, is treated as a data row.
                    readItem = sr.ReadLine

                    Do While readItem IsNot Nothing
                        list.Add(readItem)
                        readItem = sr.ReadLine
                    Loop
                End Using
            End If

            Dim splitKey As Char = ";"c
            Dim setTempData As Dictionary(Of Integer, Dictionary(Of Integer, Decimal)) = New Dictionary(Of Integer, Dictionary(Of Integer, Decimal))
            Dim checkAndSetTempData As Dictionary(Of Integer, Decimal) = New Dictionary(Of Integer, Decimal)
            Dim lineData As String()

            Dim checkMonth1 As Integer = 1
            Dim checkDay1 As Integer = 1

            'CSV読み込み
            Dim month1 As Integer = 0
            Dim day1 As Integer = 0
            Dim time1 As Integer = 0
            Dim dateInf As DateInfo

            For i As Integer = 0 To list.Count - 1
                readItem = CType(list(i), String)

                ' Rows are separated by semicolons. Field 0 holds the date and time, and field
                ' DataPartNumber.Temperature (1) holds the temperature, which CDec parses under
                ' the current culture.
                lineData = readItem.Split(splitKey)

                Dim dateAndTime As String = lineData(0).Trim

                ' The date is read by position: the month from characters 0–1, the day from 3–4,
                ' and the hour from the two characters before the first colon. For "01/15
                ' 13:00;5.2" this gives month 1, day 15, hour 13 and temperature 5.2.
                month1 = CInt(dateAndTime.Substring(0, 2))
                day1 = CInt(dateAndTime.Substring(3, 2))
                time1 = CInt(dateAndTime.Substring(dateAndTime.IndexOf(":") - 2, 2))

                dateInf = New DateInfo With {.Month = month1, .Day = day1, .Time = time1}

                ' Only the first row for a given month, day and hour is kept; later duplicates are
                ' skipped in both tables.
                If Not _anotherTemperatureData.ContainsKey(dateInf) Then
                    _anotherTemperatureData.Add(dateInf, CDec(lineData(DataPartNumber.Temperature)))

                    ' Rows are grouped in runs. checkMonth1 and checkDay1 name the day being
                    ' filled and start at January 1, so the file must be in chronological order
                    ' beginning with 1/1. A month or day that reappears after its group was stored
                    ' makes Dictionary.Add throw ArgumentException.
                    If checkMonth1.Equals(month1) Then
                        If checkDay1.Equals(day1) Then
                            checkAndSetTempData.Add(time1, CDec(lineData(DataPartNumber.Temperature)))
                        Else
                            ' A new day in the same month stores the previous day's hour table
                            ' under that day's number and starts a fresh table with this row.
                            setTempData.Add(checkDay1, checkAndSetTempData)
                            checkAndSetTempData = New Dictionary(Of Integer, Decimal)
                            checkAndSetTempData.Add(time1, CDec(lineData(DataPartNumber.Temperature)))
                            checkDay1 = day1
                        End If
                    Else
                        ' A new month stores both the open day and the open month, then restarts
                        ' with this row's month and day.
                        setTempData.Add(checkDay1, checkAndSetTempData)
                        _temperature.Add(checkMonth1, setTempData)
                        setTempData = New Dictionary(Of Integer, Dictionary(Of Integer, Decimal))
                        checkAndSetTempData = New Dictionary(Of Integer, Decimal)
                        checkAndSetTempData.Add(time1, CDec(lineData(DataPartNumber.Temperature)))
                        checkMonth1 = month1
                        checkDay1 = day1
                    End If

                End If

                ' After the last row the open day and month are stored, which is the only point at
                ' which the final month reaches _temperature. For example, the rows for 12/31 stay
                ' in the open tables until here.
                If i = list.Count - 1 Then
                    setTempData.Add(checkDay1, checkAndSetTempData)
                    _temperature.Add(checkMonth1, setTempData)
                End If
            Next

        End If

        Return _temperature

    End Function

    ''' <summary>
    ''' 外気データ最大最小取得（外気）
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetOutdoorTempMinAndMax(temperatureDatas As Dictionary(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal)))) As TemperatureValue

        Dim minList As List(Of Decimal) = New List(Of Decimal)
        Dim maxList As List(Of Decimal) = New List(Of Decimal)
        Dim orderTempData As Dictionary(Of Integer, Decimal) = New Dictionary(Of Integer, Decimal)

        For Each dMonth As Integer In temperatureDatas.Keys
            For Each dDate As Integer In temperatureDatas(dMonth).Keys

                orderTempData = temperatureDatas(dMonth)(dDate)
                ' Each day's hour entries are copied into a list and sorted by ascending
                ' temperature. Element 0 is then that day's minimum and the last element its
                ' maximum, and a day with no hours throws ArgumentOutOfRangeException.
                Dim tmp As List(Of KeyValuePair(Of Integer, Decimal)) = New List(Of KeyValuePair(Of Integer, Decimal))(orderTempData)
                tmp.Sort(Function(a, b) CompairOutdoorTemperature(a, b))

                minList.Add(tmp(0).Value)
                maxList.Add(tmp(tmp.Count - 1).Value)
            Next
        Next

        ' The overall minimum is the smallest daily minimum and the overall maximum is the largest
        ' daily maximum. Example: days {0: 3.0, 1: -1.5} and {0: 7.2} give mins [-1.5, 7.2] and
        ' maxes [3.0, 7.2], so the result is -1.5 and 7.2. An empty table throws at minList(0).
        minList.Sort()
        maxList.Sort()

        Return New TemperatureValue With {.MinTemperature = minList(0), .MaxTemperature = maxList(maxList.Count - 1)}

    End Function


    ''' <summary>
    ''' 温度データ比較
    ''' </summary>
    ''' <param name="tempA">温度A</param>
    ''' <param name="tempB">温度B</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CompairOutdoorTemperature(tempA As KeyValuePair(Of Integer, Decimal), tempB As KeyValuePair(Of Integer, Decimal))

        ' Orders pairs by temperature alone, ascending. The hour key is ignored, so pairs with
        ' equal temperatures may come out in either order.
        Return tempA.Value.CompareTo(tempB.Value)

    End Function

#End Region


#Region "暗号化ファイル"

#Region " ファイルの復号化 "
    ''' <summary>
    ''' AESにより復号化して、復号化したファイルを作成する
    ''' </summary>
    ''' <param name="sourceFile">復号化するファイル名</param>
    ''' <param name="destFile">復号化されたファイル名</param>
    ''' <param name="password">復号化に使用するパスワード</param>
    Public Shared Sub DecryptFile( _
        ByVal sourceFile As String, ByVal destFile As String, _
        ByVal password As String)

        'RijndaelManagedオブジェクトを作成
        Dim rijndael As New RijndaelManaged()

        '必要な情報を渡して、RijndaelManagedの
        'KeyとIVを生成するメソッドを呼び出す
        Dim key As Byte() = Nothing
        Dim iv As Byte() = Nothing

        ' パスワードからキーと初期化ベクタを生成する
        GenerateKeyFromPassword(password, rijndael.KeySize, key, _
            rijndael.BlockSize, iv)

        'KeyとIVを設定する
        rijndael.Key = key
        ' Key and IV must come from the same password, salt and iteration count used for
        ' encryption. With RijndaelManaged's default 256-bit key and 128-bit block, that is 32 key
        ' bytes and 16 IV bytes.
        rijndael.IV = iv

        '復号化するファイルを開く
        Dim srcFileStream As New FileStream(sourceFile, FileMode.Open, FileAccess.Read)

        Dim decryptor As ICryptoTransform = Nothing
        Dim cs As CryptoStream = Nothing
        Dim destFileStream As FileStream = Nothing
        Try
        ' Crytographicオブジェクトを作成
        decryptor = rijndael.CreateDecryptor()
        ' In Read mode the CryptoStream decrypts as bytes are pulled from the source file. A wrong
        ' password or a damaged file usually surfaces as a CryptographicException about padding
        ' when the final block is read.
        cs = New CryptoStream(srcFileStream, decryptor, _
            CryptoStreamMode.Read)

        '復号化後のファイルを開く
        destFileStream = New FileStream(destFile, FileMode.Create, FileAccess.Write)

        '復号化ストリームを読み込んで、ファイルに書き込む
        Dim fileBuf As Byte() = New Byte(1023) {}
        ' Copies in 1,024-byte chunks until Read returns 0 at the end of the decrypted data.
        ' FileMode.Create overwrites an existing destination, and after an exception the bytes
        ' already written remain in that file.
        While True
            Dim readSize As Integer = cs.Read(fileBuf, 0, fileBuf.Length)
            If readSize = 0 Then
                Exit While
            Else
                destFileStream.Write(fileBuf, 0, readSize)
            End If
        End While

        Finally
        '閉じる
        If destFileStream IsNot Nothing Then destFileStream.Close()
        ' All streams are closed in Finally, so handles are released even when decryption fails.
        ' The source is opened before Try, so a failure to open it leaves nothing to close.
        srcFileStream.Close()
        If cs IsNot Nothing Then cs.Close()
        If decryptor IsNot Nothing Then decryptor.Dispose()
        End Try

    End Sub
#End Region

#Region " AES暗号用のKeyとIVを生成する "
    ''' <summary>
    ''' パスワードから共通鍵（キーとIV）を生成する
    ''' </summary>
    ''' <param name="password">生成元となるパスワード</param>
    ''' <param name="keySize">生成するキーのサイズ（ビット）</param>
    ''' <param name="key">生成されたキーが格納される場所</param>
    ''' <param name="blockSize">生成するIVのサイズ（ビット）</param>
    ''' <param name="iv">生成されたIVが格納される場所</param>
    Private Shared Sub GenerateKeyFromPassword( _
        ByVal password As String, ByVal keySize As Integer, _
        ByRef key As Byte(), ByVal blockSize As Integer, ByRef iv As Byte())

        'パスワードから共通鍵を生成する
        Dim bsalt As Byte() = System.Text.Encoding.UTF8.GetBytes("saltは必ず8バイト以上")
        ' Rfc2898DeriveBytes implements PBKDF2 with HMAC-SHA1 by default, applied here to the
        ' password and a fixed UTF-8 salt. Because the salt is constant, the same password always
        ' yields the same key and IV.
        Dim deriveBytes As New Rfc2898DeriveBytes(password, bsalt)
        ' The iteration count is part of the derivation, so changing it changes every derived key
        ' and IV.
        deriveBytes.IterationCount = 1000

        ' Key and IV come from one continuous byte stream, key first. With a 256-bit key and a
        ' 128-bit block, bytes 0–31 become the key and bytes 32–47 the IV, so swapping these two
        ' lines changes both.
        key = deriveBytes.GetBytes(keySize \ 8)
        iv = deriveBytes.GetBytes(blockSize \ 8)

    End Sub
#End Region

#End Region

    ''' <summary>
    ''' エクスポートテンプレートの作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateCsvTemplete() As List(Of String)

        Dim dataList As List(Of String) = New List(Of String)

        ' The header and rows are tab-separated with columns for month, day, hour and temperature,
        ' unlike the semicolon-separated files GetWeatherData reads.
        Dim header1 As String = "Month" & vbTab & "Day" & vbTab & "Hour" & vbTab & "DBT(C)"

        dataList.Add(header1)

        Dim month1 As Integer = 1
        Dim day1 As Integer = 1
        Dim time1 As Integer = 0
        Dim tempreture1 As String = "0.0"

        Dim maxDayCount As Integer = 31

        Dim contStr As String = ""
        month1 = 1

        Do
            ' February is fixed at 28 days, so the template always has 365 days × 24 hours = 8,760
            ' rows after the header, each with temperature "0.0".
            Select Case month1
                Case 2
                    maxDayCount = 28
                Case 4, 6, 9, 11
                    maxDayCount = 30
                Case Else
                    maxDayCount = 31
            End Select

            Dim limitDay As Integer = maxDayCount
            day1 = 1
            Do While day1 <= limitDay
                time1 = 0
                ' Hours run from 0 to 23 as plain integers without zero padding, so the first row
                ' is "1", "1", "0" and "0.0" separated by tabs.
                Do
                    contStr = month1.ToString & vbTab & day1.ToString & vbTab & time1.ToString & vbTab & tempreture1
                    dataList.Add(contStr)

                    time1 += 1

                Loop While time1 <= 23

                day1 += 1

            Loop

            month1 += 1

        Loop While month1 <= 12

        Return dataList
    End Function

    ''' <summary>
    ''' 検索した都市の気象データをExportデータに変換する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertWeatherDataToExportData(cityWeatherDatas As Dictionary(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal)))) As List(Of String)

        Dim dataList As List(Of String) = New List(Of String)

        Dim header1 As String = "Month" & vbTab & "Day" & vbTab & "Hour" & vbTab & "DBT(C)"
        dataList.Add(header1)

        Dim exportData As String = ""

        For Each month As Integer In cityWeatherDatas.Keys
            For Each day As Integer In cityWeatherDatas(month).Keys
                For Each hour As Integer In cityWeatherDatas(month)(day).Keys
                    Dim temperatureValue As Decimal = cityWeatherDatas(month)(day)(hour)
                    ' Temperatures use Decimal.ToString under the current culture and keep the
                    ' scale parsed from the file, so a value read as 5.20 is written as "5.20".
                    exportData = month.ToString & vbTab & day.ToString & vbTab & hour.ToString & vbTab & temperatureValue.ToString

                    dataList.Add(exportData)
                Next
            Next
        Next

        Return dataList
    End Function

    ''' <summary>
    ''' インポートデータ保存フォルダー削除
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DeleteImportDataSavingFolder()

        ' Deletes the import folder and everything in it, but leaves the Selection Tool parent in
        ' place. The name lists built in the constructor are not refreshed, so imported names stay
        ' listed until a new instance is created.
        If Directory.Exists(ImportDataSavingFloderPath) Then
            'ディレクトリの場合
            ' フォルダー削除
            System.IO.Directory.Delete(ImportDataSavingFloderPath, True)
        End If
    End Sub

End Class
