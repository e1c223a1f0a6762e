' Holds one language's UI strings in memory through a single lazily created instance.
' LoadLanguageResource takes a named mutex and has ExcelToResourceUtility turn languageT.xlsx in
' SourceDirectory into a resx there. It then reads that resx back into the dictionary GetString
' serves from. The chosen language and data type live in fields and can be saved to, and restored
' from, small text files holding the enum name.
Imports System.Reflection
Imports System.Resources
Imports System.Threading

Public Class ResourceUtility

    Public Const FIRST_REGION As FirstRegions = FirstRegions.Europe
    Private Shared _instance As ResourceUtility = Nothing
    Private Const _LANG_FILENAME As String = "lang.txt"
    Private Const _DATATYPE_FILENAME As String = "dataType.txt"

    Private _resource As New Dictionary(Of String, String)

    ''' <summary>
    ''' Private, so GetInstance is the only way to get an instance. SourceDirectory ends in the
    ''' Europe member name. English is loaded at once only if that folder exists; otherwise
    ''' GetString returns empty strings until a load succeeds.
    ''' </summary>
    Private Sub New()
        Dim appDataPath As String = IO.Path.Combine(IO.Path.Combine(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Constants.CompanyName), Constants.ApplicationSeriesName), Constants.UserDataDirectory)
        SourceDirectory = IO.Path.Combine(appDataPath, [Enum].GetName(GetType(FirstRegions), FirstRegions.Europe))
        If IO.Directory.Exists(SourceDirectory) Then
            LoadLanguageResource(LanguageResources.English)
        End If
    End Sub

    Private _SourceDirectory As String = ""

    ''' <summary>
    ''' A new value takes effect on the next LoadLanguageResource.
    ''' </summary>
    Public Property SourceDirectory() As String
        Get
            Return _SourceDirectory
        End Get
        Set(ByVal value As String)
            _SourceDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Creates the instance on the first call and returns that same instance afterwards.
    ''' </summary>
    Public Shared Function GetInstance() As ResourceUtility
        If _instance Is Nothing Then
            _instance = New ResourceUtility()
        End If
        Return _instance

    End Function

    Private _hasError As Boolean = False

    ''' <summary>
    ''' Set again by every load: False only when the resx write returned a name and the read-back
    ''' finished.
    ''' </summary>
    Public ReadOnly Property HasError() As Boolean
        Get
            Return _hasError
        End Get
    End Property

    ''' <summary>
    ''' Matches enum member names exactly and case-sensitively, reversing what WriteLanguageFile
    ''' writes. "Czech" gives Czech, while "czech" or text with a trailing newline gives English.
    ''' </summary>
    Public Function ConvertStringToResourceEnum(ByVal languageName As String) As LanguageResources
        For Each valueName As LanguageResources In [Enum].GetValues(GetType(LanguageResources))
            If valueName.ToString = languageName Then
                Return valueName
            End If
        Next
        '見つからなかった時英語を返す
        Return LanguageResources.English
    End Function

    ''' <summary>
    ''' Set by SetLanguageResource, or at the end of a load that threw nothing, even when the resx
    ''' write failed.
    ''' </summary>
    Private _loadedLanguage As LanguageResources

    Public Function GetLanguageResource() As LanguageResources
        Return _loadedLanguage
    End Function

    Public Sub SetLanguageResource(lang As LanguageResources)
        _loadedLanguage = lang
    End Sub

    ''' <summary>
    ''' Defaults to Production, the zero value, and changes only through SetDataType.
    ''' </summary>
    Private _loadedDataType As DataType

    Public Sub LoadLanguageResource(ByVal language As LanguageResources)
        Dim componentFullName As String = New System.Diagnostics.StackTrace().GetFrame(0).GetMethod().DeclaringType.FullName
        Dim compornentName As String = MethodBase.GetCurrentMethod().Name
        Dim exclusiveGroup = $"■ File I/O Exclusive control => {componentFullName}.{compornentName} : "

        ' Each WaitOne waits up to 5 s, and after 30 s in all the process is ended with FailFast.
        Dim mutexWaitingFlag As Boolean = False
        Dim mutexWaitingTime As Integer = 5000
        Dim mutexTimeout As Integer = 30000
        Dim savePath As String = String.Empty
        Dim langName As String = String.Empty
        Dim myMutex As Mutex = Nothing
        Dim mutexAxisLimit As Boolean = False
        ' Any exception is swallowed here, including a missing workbook, sheet or column;
        ' HasError then reports it, as it does a failed resx write.
        Try
            ' A named mutex, so processes using this name take turns rewriting and rereading the
            ' shared resx.
            Dim mutexObjName = $"LanguageResource({FirstRegions.Europe})"
            Dim startTime As DateTime = DateTime.Now
            myMutex = New Mutex(False, mutexObjName)
            ' The time check runs before each wait, so the 30 s limit can be overrun by up to one
            ' 5 s wait.
            Do Until mutexAxisLimit
                If ((DateTime.Now - startTime).TotalMilliseconds > mutexTimeout) Then
                    mutexAxisLimit = False
                    Environment.FailFast($"{DateTime.Now},{mutexObjName} The application was terminated.")
                End If
                Try
                    mutexAxisLimit = myMutex.WaitOne(mutexWaitingTime, mutexWaitingFlag)
                Catch ex As AbandonedMutexException
                    ' An abandoned mutex is still acquired by this thread, so it counts as owned
                    ' and is released in Finally.
                    mutexAxisLimit = True
                End Try
            Loop
            ' Maps the enum to the workbook's header text. AustrianGerman and German read the same
            ' column, and Thai, Korean and any other value read the English column.
            Select Case language
                Case LanguageResources.Japanese
                    langName = "日本語"
                Case LanguageResources.English
                    langName = "英語"
                Case LanguageResources.AustrianGerman
                    langName = "ドイツ語"
                Case LanguageResources.Croatian
                    langName = "クロアチア語"
                Case LanguageResources.Czech
                    langName = "チェコ語"
                Case LanguageResources.Dutch
                    langName = "オランダ語"
                Case LanguageResources.French
                    langName = "フランス語"
                Case LanguageResources.German
                    langName = "ドイツ語"
                Case LanguageResources.Hungarian
                    langName = "ハンガリー語"
                Case LanguageResources.Italian
                    langName = "イタリア語"
                Case LanguageResources.Polish
                    langName = "ポーランド語"
                Case LanguageResources.Portuguese
                    langName = "ポルトガル語"
                Case LanguageResources.Russian
                    langName = "ロシア語"
                Case LanguageResources.Slovakian
                    langName = "スロバキア語"
                Case LanguageResources.Slovenian
                    langName = "スロベニア語"
                Case LanguageResources.Spanish
                    langName = "スペイン語"
                Case LanguageResources.Chinese
                    langName = "中国語"
                Case LanguageResources.Turkish
                    langName = "トルコ語"
                Case LanguageResources.Indonesia
                    langName = "インドネシア語"
                Case LanguageResources.Vietnamese
                    langName = "ベトナム語"

                Case Else
                    langName = "英語"
            End Select

            '言語Excel作成
            Dim path = "languageT"
            Dim lang = New ExcelToResourceUtility(path & ".xlsx")
            savePath = lang.GanerateResource(SourceDirectory, langName)
            _hasError = (savePath.Length = 0)
            ' Cleared before the result is checked, so a failed write leaves no strings. An
            ' exception thrown before this line keeps the previous strings.
            _resource.Clear()
            If Not _hasError Then
                ' リソースファイルを読み込む
                Dim resourceFilePath As String = IO.Path.Combine(SourceDirectory, savePath)
                Using resReader = New ResXResourceReader(resourceFilePath)
                    Dim enumDictionary As System.Collections.IDictionaryEnumerator =
                    resReader.GetEnumerator()
                    Do While enumDictionary.MoveNext()
                        Dim cPath As DictionaryEntry = enumDictionary.Current
                        ' ディクショナリーに追加する
                        _resource.Add(CStr(cPath.Key), CStr(cPath.Value))
                    Loop
                End Using
            End If
            _loadedLanguage = language
        Catch ex As Exception
            _hasError = True
        Finally
            ' Releases only when this thread owns the mutex, since releasing one it does not own
            ' throws; Close runs whenever a mutex was created.
            If mutexAxisLimit Then
                myMutex.ReleaseMutex()
            End If
            If myMutex IsNot Nothing Then myMutex.Close()
        End Try
    End Sub

    Public Function GetDataType() As DataType
        Return _loadedDataType
    End Function

    Public Sub SetDataType(type As DataType)
        _loadedDataType = type
    End Sub


    ''' <summary>
    ''' Returns an empty string, never Nothing, for a blank id, an unknown id or a stored Nothing,
    ''' so a missing entry looks the same as empty text.
    ''' </summary>
    Public Function GetString(id As String) As String
        If String.IsNullOrEmpty(id) Then
            Return String.Empty
        End If

        If Not _resource.Keys.Contains(id) Then
            Return String.Empty
        End If
        Dim strResource As String = _resource.Item(id)

        If strResource Is Nothing Then
            Return String.Empty
        End If
        Return strResource

    End Function

#Region "Read/Write file"

    ''' <summary>
    ''' An empty or Nothing folder writes to the current directory. The name is written with no
    ''' newline so it converts back exactly, and write errors are ignored.
    ''' </summary>
    Public Sub WriteLanguageFile(Optional dataFilePath As String = "")
        Dim filePath As String = ""
        If dataFilePath IsNot Nothing AndAlso dataFilePath <> "" Then
            filePath = IO.Path.Combine(dataFilePath, _LANG_FILENAME)
        Else
            filePath = _LANG_FILENAME
        End If

        Try
            Using sw As New IO.StreamWriter(filePath)
                sw.Write(Me.GetLanguageResource.ToString)

            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the raw file text without checking it, or "English" when the file is absent or
    ''' unreadable.
    ''' </summary>
    Public Function ReadLanguageFile(Optional dataFilePath As String = "") As String
        Dim defaultValue As String = LanguageResources.English.ToString
        Dim enumName As String = defaultValue
        Dim filePath As String = ""
        If dataFilePath IsNot Nothing AndAlso dataFilePath <> "" Then
            filePath = IO.Path.Combine(dataFilePath, _LANG_FILENAME)
        Else
            filePath = _LANG_FILENAME
        End If
        If IO.File.Exists(filePath) Then
            Try
                Using sr As New IO.StreamReader(filePath)
                    enumName = sr.ReadToEnd
                End Using
            Catch ex As Exception
            End Try

        End If

        Return enumName

    End Function

    ''' <summary>
    ''' Uses the same path rule and silent error handling as WriteLanguageFile.
    ''' </summary>
    Public Sub WriteDataTypeFile(Optional dataFilePath As String = "")
        Dim filePath As String = ""
        If dataFilePath IsNot Nothing AndAlso dataFilePath <> "" Then
            filePath = IO.Path.Combine(dataFilePath, _DATATYPE_FILENAME)
        Else
            filePath = _DATATYPE_FILENAME
        End If

        Try
            Using sw As New IO.StreamWriter(filePath)
                sw.Write(Me.GetDataType.ToString)

            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Any read or parse error gives "Production". Enum.Parse also accepts numbers, so "1" gives
    ''' "Test" and an undefined "7" comes back as "7".
    ''' </summary>
    Public Function ReadDataTypeFile(Optional dataFilePath As String = "") As String
        Dim defaultValue As DataType = DataType.Production
        Dim enumId As DataType = defaultValue
        Dim filePath As String = ""
        If dataFilePath IsNot Nothing AndAlso dataFilePath <> "" Then
            filePath = IO.Path.Combine(dataFilePath, _DATATYPE_FILENAME)
        Else
            filePath = _DATATYPE_FILENAME
        End If
        If IO.File.Exists(filePath) Then
            Try
                Using sr As New IO.StreamReader(filePath)
                    Dim enumName As String = sr.ReadToEnd
                    enumId = CType([Enum].Parse(GetType(DataType), enumName), DataType)
                End Using
            Catch ex As Exception
            End Try
        End If

        Return enumId.ToString

    End Function

#End Region

#Region "Enum settings"
    Public Enum DataType
        Production
        Test
    End Enum
    ''' <summary>
    ''' Member names are the text stored in lang.txt, so renaming one makes older saved files load
    ''' English.
    ''' </summary>
    Public Enum LanguageResources
        Japanese
        English
        AustrianGerman
        Croatian
        Czech
        Dutch
        French
        German
        Hungarian
        Italian
        Polish
        Portuguese
        Russian
        Slovakian
        Slovenian
        Spanish
        Chinese
        Turkish
        Indonesia
        Vietnamese
        Thai
        Korean
    End Enum
    ''' <summary>
    ''' None is -1 and the rest count up from Europe = 1, so Africa is 8.
    ''' </summary>
    Public Enum FirstRegions
        None = -1
        Europe = 1
        MiddleEast
        NorthAmerica
        [Global]
        China
        Japan
        India
        Africa
    End Enum
    Public Enum Brands
        None = -1
        Solvimex = 1
        SolvimexCarrier
        Carrier
    End Enum

#End Region

#Region "Properties"
    ''' <summary>
    ''' The constructor joins CompanyName, ApplicationSeriesName and UserDataDirectory under
    ''' LocalApplicationData.
    ''' </summary>
    Public Class Constants
        Public Shared ReadOnly CompanyName As String = "Contoso Climate"
        Public Shared ReadOnly ApplicationSeriesName As String = "SelectionTool"
        Public Shared ReadOnly MasterDataDirectory As String = "MasterDatas"
        Public Shared ReadOnly SalesDataDirectory As String = "SalesDatas"
        Public Shared ReadOnly UserDataDirectory As String = "UserDatas"
    End Class
#End Region


End Class
