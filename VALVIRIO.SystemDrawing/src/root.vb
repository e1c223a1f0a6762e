' Drives the application's start and shutdown: the constructor sets third-party library licenses,
' the shared AppDeclare and LicenseManager, and the default printer, and Run then walks the whole
' session. Run shows a splash, upgrades language, master and picture files, resolves the UI
' language, runs a chain of license and registration checks that can end the process or open
' registration dialogs, loads master data (partly on a background thread), builds the main window
' and runs the message loop. When the window closes it writes a usage-record JSON file and
' disposes the objects it owns. Through IDialogArgs, dialogs reach the configuration, image
' manager, license manager and active document. AppConfig must follow LoadFrst, because it depends
' on the master data that call loads.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports ST.Common
Imports VALVIRIO.SystemDrawing.Model

Public Class Root
    Implements VALVIRIO.SystemDrawing.Model.IDialogArgs


#Region "Members"

    ''' <summary>
    ''' Holds the arguments given to the constructor; Run reads their Length, so a Root built with
    ''' Nothing fails at that point.
    ''' </summary>
    Protected _commandLineArgs() As String = Nothing
    ''' <summary>
    ''' Stays empty when no printer is installed; otherwise Initialize sets it to the default
    ''' printer, and ActivePrinterName can replace it.
    ''' </summary>
    Protected _activePrinterName As String = ""

    ''' <summary>
    ''' Declared WithEvents so the splash screen's CloseSplash event reaches
    ''' _splashScreen_CloseSplash; closeSplash resets it to Nothing, and each close path checks for
    ''' that.
    ''' </summary>
    Protected WithEvents _splashScreen As SplashScreen = Nothing

    Protected _helpProvider As HelpProvider = Nothing
    Protected _temporaryFiles As VALVIRIO.SystemDrawing.Model.TemporaryFiles = Nothing
    Protected _appConfig As VALVIRIO.SystemDrawing.Model.AppConfig = Nothing
    Protected _dialogs As Dialogs = Nothing
    Protected _mainWindow As MainWindow = Nothing
    Protected _imageManager As VALVIRIO.SystemDrawing.Model.ImageManager = Nothing
    ''' <summary>
    ''' Only the ActiveDocument setter writes this field; the getter reads the main window instead,
    ''' so a value stored here is not returned by that property.
    ''' </summary>
    Protected _document As Model.Document = Nothing
    Protected _language As MultiLanguageUtility.ResourceUtility.LanguageResources
    ''' <summary>
    ''' Shared, so there is one per process; each new Root replaces both shared fields in
    ''' Initialize.
    ''' </summary>
    Private Shared _AppDeclare As AppDeclare = Nothing
    Private Shared _licenseManager As LicenseManager = Nothing
#End Region

#Region "コンストラクタ"
    Public Sub New(ByVal args() As String)
        Initialize(args)
    End Sub
#End Region

#Region "初期化処理"
    ''' <summary>
    ''' The order matters: the library licenses come first, then AppDeclare for the Tubing
    ''' application, then the LicenseManager that is built from it.
    ''' </summary>
    Protected Sub Initialize(ByVal args() As String)
        ''Asposeコンポーネントのライセンスセット
        SetLicenseOfAsposeDlls()
        ''AppDeclare
        _AppDeclare = New AppDeclare(AppDeclare.Applications.Tubing)
        ''必ず最初に呼んでください
        Root._licenseManager = New LicenseManager(_AppDeclare)
        ''
        _commandLineArgs = args

        ' A new PrintDocument starts with the system's default printer, so its PrinterName is the
        ' default printer's name.
        If System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0 Then
            Dim pd As New System.Drawing.Printing.PrintDocument()
            _activePrinterName = pd.PrinterSettings.PrinterName
        End If

    End Sub
#End Region

#Region "プロパティ"

    Public ReadOnly Property CommandLineArgs() As String()
        Get
            Return _commandLineArgs
        End Get
    End Property

    Public Property ActivePrinterName() As String
        Get
            Return _activePrinterName
        End Get
        Set(ByVal value As String)
            _activePrinterName = value
        End Set
    End Property
    Public ReadOnly Property Language As MultiLanguageUtility.ResourceUtility.LanguageResources
        Get
            Return _language
        End Get
    End Property
#End Region

#Region "メイン処理"
    Friend Sub Run()
        ''スプラッシュスクリーンの生成
        _splashScreen = New SplashScreen(Me, 500)
        ''Spashスクリーン表示フラグ
        Dim keyPress As Boolean = False
        _splashScreen.Show()
        ' keyPress is True only when ShowWithKeyPress returns exactly Keys.Shift; Shift combined
        ' with another modifier does not count.
        keyPress = (_splashScreen.ShowWithKeyPress = Keys.Shift)
        _splashScreen.Refresh()
        ' Lets the splash paint before the blocking server, file and license work that follows.
        Application.DoEvents()

        ' Startup time that CreateLogFile subtracts from the closing time to get the session
        ' length.
        Dim dateStartupTime As Date = Date.Now
        '■---------------------------------------------------------------------------
        ' サーバーログ情報書込み処理
        '■---------------------------------------------------------------------------
        ST.Common.LicenseManager.TryServerLogInfo()
        ''Languageファイルがなければコピーする
        ''起動時のカルチャー情報のラジオボタンのSelectedIndexで行うので、Appconfigの生成前に行う必要がある
#Region "Languageファイルのコピーただし、特注への移植時にコピーすべきではない時がある"
        ST.Common.AppDeclare.UpgradeLanguageFile(Application.StartupPath)
#End Region
        ''マスタデータファイルのバックアップから戻す
#Region "MasterDateファイルのコピーただし、特注への移植時にコピーすべきではない時がある"
        ST.Common.AppDeclare.UpgradeMasterDataFile(Application.StartupPath)

#End Region
        ''Pictureファイルのコピー
#Region "Pictureファイルのコピーただし、特注への移植時にコピーすべきではない時がある"
        ST.Common.AppDeclare.UpgradePictureFile(Application.StartupPath)

#End Region


        ''ヘルププロヴァイダ
        _helpProvider = New HelpProvider With {.HelpNamespace = VALVIRIO.SystemDrawing.Model.RootConstants.HelpFileName}
        ''一時ファイル
        _temporaryFiles = New VALVIRIO.SystemDrawing.Model.TemporaryFiles
        ''言語
        Dim l As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance
        ' The file holds a member name; the same text is parsed twice, into LanguageResources and
        ' into LanguageKeys, and each parse falls back to English or en on its own when the text
        ' does not match.
        Dim str As String = l.ReadLanguageFile(AppDeclare.UserRegionDataDirectory.ToString())
        If [Enum].TryParse(Of MultiLanguageUtility.ResourceUtility.LanguageResources)(str, _language) = False Then
            _language = MultiLanguageUtility.ResourceUtility.LanguageResources.English
        End If
        l.LoadLanguageResource(_language)

        ' strLng is handed to the background master-data load, so master data follows the same
        ' language file as the UI resources.
        Dim strLng As GlobalModule.LanguageKeys
        If [Enum].TryParse(Of GlobalModule.LanguageKeys)(str, strLng) = False Then
            strLng = GlobalModule.LanguageKeys.en
        End If

        ' Set when the new-user branch has already shown registration for unsent data, so the
        ' block after the main window is built does not show it a second time.
        Dim isFlashed As Boolean = False

        ''ユーザー情報
        If LicenseManager IsNot Nothing Then
            ' Only installations with a non-empty RegId go through the server update and status
            ' checks. A disabled or deleted status ends the process at once. NEEDCHECK clears
            ' WaitForResultFlg, which later makes userRegist choose reclaimedReRegistration.
            If LicenseManager.UserConfig.RegId.Length <> 0 Then
                ST.Common.LicenseManager.TryServerUpdateInfomation()
                ShiftKeyPlese(keyPress)
                '' データ状態でシャットダウンかを確認
                If LicenseManager.UserConfig.DataStatusFlg = ST.Common.DetaStatusClass.DetaStatus.DISABLEDONLY_STATUS Then
                    End
                ElseIf LicenseManager.UserConfig.DataStatusFlg = ST.Common.DetaStatusClass.DetaStatus.DELUSER_STATUS Then
                    End
                ElseIf LicenseManager.UserConfig.DataStatusFlg = ST.Common.DetaStatusClass.DetaStatus.NEEDCHECK_STATUS Then
                    LicenseManager.UserConfig.WaitForResultFlg = False
                Else
                    ' An unapproved install that is not reapplied with days still left is limited
                    ' to 13 days after its first install date: installed on day 1 gives maxDate
                    ' day 14, and on day 15 the message is shown and the process ends.
                    If Not LicenseManager.IsApploved Then
                        Dim isReapplied As Boolean = False
                        If LicenseManager.UserConfig.ReappliedFlag AndAlso LicenseManager.UsePeriodDay > 0 Then
                            isReapplied = True
                        End If
                        If Not isReapplied Then
                            ''Approvalされていなければ以下の処理
                            Dim maxDate As Date = DateAdd("d", 13, LicenseManager.GetFirstInstallDatetime.ToString("yyyy/MM/dd"))
                            If Date.Now.Date > maxDate Then
                                Dim msg As String = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("E0001M0012") & "(Code:001)"
                                closeSplash()
                                ' The start ends however the box is closed (under Mono its title bar X answers Cancel).
                                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                                End
                            End If
                        End If
                    End If
                    ''アプリケーションを現在のリージョンで使うことができるか
                    If LicenseManager.IsTrial OrElse LicenseManager.CanUseAppEuro Then
                        ''Do nothing
                    Else
                        ' A registration for another region gets a message and Exit Sub, which
                        ' leaves Run without a main window and without CloseProcess.
                        Dim regionText As String = Chr(34) & LicenseManager.GetRegionText() & Chr(34)
                        Dim msg As String = "Your registration is set to " & regionText & " region, please use the application for " & regionText & " region."
                        closeSplash()
                        MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If


            End If

            ' Runs for every installation that has a LicenseManager, whether or not it is
            ' registered.
            ShiftKeyPlese(keyPress)
            ''New User
            If LicenseManager.IsNewUserEntry = False Then
                closeSplash()
                userRegist(Me)
                '' 期限が無制限の時、OKボタンだけしか押せないようにする
                If LicenseManager.IsUseExpiration = False Then
                    ' The start ends however the box is closed (under Mono its title bar X answers Cancel).
                    MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("E0001M0012") & "(Code:002)", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    End
                End If
                If (LicenseManager.IsUnSentDataFlg) Then
                    isFlashed = True
                End If
            Else
                ' Known users get no prompt when the status is 0 or 1 with no valid expiration
                ' date, when the status is NEEDCHECK, or when reapplied. Otherwise 1 to 30
                ' remaining days opens the expiration dialog, and OK there opens registration.
                If (LicenseManager.UserConfig.DataStatusFlg = 0 OrElse LicenseManager.UserConfig.DataStatusFlg = 1) AndAlso Not IsDate(LicenseManager.UserConfig.Expirationdate) Then
                    ''Do nothing
                ElseIf LicenseManager.UserConfig.DataStatusFlg = ST.Common.DetaStatusClass.DetaStatus.NEEDCHECK_STATUS Then
                    ''Do nothing
                ElseIf LicenseManager.UserConfig.ReappliedFlag Then

                    ''デモ期間で
                Else
                    '' 期限が１〜30日の場合
                    Dim peroid As Integer = LicenseManager.UsePeriodDay
                    If (peroid >= 1 AndAlso peroid <= 30) Then
                        closeSplash()
                        Dim f As New ExpirationDateDialog(LicenseManager.UsePeriodDay) With {.StartPosition = FormStartPosition.CenterScreen}
                        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                            userRegist(Me)
                        End If
                    End If

                End If
            End If
        End If

        '' テストデータ対応
        If LicenseManager.UserConfig.DataStatusFlg = 2 Then
            If LicenseManager.IsRegist Then
                LicenseManager.TryServerLicenseVersion()
                ' マスター版の登録
                FixedDatas.DataTypeList = New ST.Common.MasterDataTypeClass(_AppDeclare).GetDataTypes
            End If
            If LicenseManager.UserConfig.TestDataFlg = ST.Common.TestDataClass.TestData.IS_TEST_USE Then
                Dim tg As Model.FixedDatas.DataType
                ' If the data-type file content does not parse, the target data type falls back to
                ' Production.
                If [Enum].TryParse(Of Model.FixedDatas.DataType)(MultiLanguageUtility.ResourceUtility.GetInstance.ReadDataTypeFile(AppDeclare.UserDataDirectory.ToString()), tg) = False Then
                    tg = Model.FixedDatas.DataType.Production
                End If
                FixedDatas.TargetDataType = tg
            End If
        End If

        Dim dataTypes As New List(Of String)
        Dim masterDataRootPath As String = _AppDeclare.MasterRegionDataRootPath
        ' Clears old master data under the region root, keeping the paths listed by
        ' GetDontDeleteFilesPath, before anything is loaded.
        Model.FixedDatas.DeleteOldMasterData(Model.FixedDatas.GetDontDeleteFilesPath(masterDataRootPath), masterDataRootPath)

        ''マスタデータ
        Try
            ' Synchronous first load; on failure Run shows the message, disposes through
            ' CloseProcess and returns without a window.
            Model.FixedDatas.LoadFrst(Application.StartupPath)
        Catch ex As System.Exception
            closeSplash()
            MsgBox("アプリケーションの起動に失敗しました" & vbCrLf & ex.Message)
            CloseProcess()
            Exit Sub
        End Try

        ''システム構成/アプリケーション構成は初版であり、マスタデータに依存
        _appConfig = New Model.AppConfig(_AppDeclare)
        ' When no region model entry lists 1 in its Cycle, the default frequency is set to b50Hz.
        If (Not Model.FixedDatas.Region_ModelEnums.Any(Function(item) item.Value.Cycle.Count > 0 AndAlso item.Value.Cycle.Contains(1))) Then
            _appConfig.DefaultFrequency = GlobalModule.FrequencyKeys.b50Hz
        End If

        ''マスタデータロード
        Dim th As New Threading.Thread(AddressOf Loadthread) With {.IsBackground = True}
        th.Start(strLng)

        ''ダイアログ
        _dialogs = New Dialogs(Me)

        ' With files on the command line, the main window needs the master data, so this loops
        ' until LoadEnd is True; without arguments the window is built while loading goes on.
        If (_commandLineArgs.Length > 0) Then
            If (FixedDatas.LoadEnd = False) Then
                While (FixedDatas.LoadEnd = False)
                    ' ファイル読込終わるまでストップ
                End While
            End If
        End If

        ''メインウィンドウ
        Try
            ' A failure in the main window constructor is handled like a master-data failure:
            ' message, CloseProcess, return.
            _mainWindow = New MainWindow(Me, _commandLineArgs)
        Catch ex As System.Exception
            closeSplash()
            MsgBox("アプリケーションの起動に失敗しました" & vbCrLf & ex.Message)
            CloseProcess()
            Exit Sub
        End Try

        ' At most one of these three prompts runs: unsent data not yet handled, NEEDCHECK status,
        ' or a registered, non-expiring license. Exceptions inside them are swallowed so the
        ' window still opens.
        If ((LicenseManager.IsUnSentDataFlg) AndAlso (isFlashed = False)) Then
            closeSplash()
            Try
                Dim flagShowWarningExpirationPeriod As Boolean = False
                Dim maxDate As Date = DateAdd("d", 13, LicenseManager.GetFirstInstallDatetime.ToString("yyyy/MM/dd"))
                ' Past the 13-day limit the stop message still comes first, the registration
                ' dialog is still shown, and the process then ends.
                If Date.Now.Date > maxDate Then
                    flagShowWarningExpirationPeriod = True
                    MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("E0001M0012") & "(Code:003)",
                                                              Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                End If
                userRegist(Me)
                If (flagShowWarningExpirationPeriod) Then
                    End
                End If
            Catch ex As Exception

            End Try
        ElseIf ((LicenseManager.UserConfig.DataStatusFlg = ST.Common.DetaStatusClass.DetaStatus.NEEDCHECK_STATUS)) Then
            closeSplash()
            Try
                Dim flagShowWarningExpirationPeriod As Boolean = False
                Dim maxDate As Date = DateAdd("d", 13, LicenseManager.GetFirstInstallDatetime.ToString("yyyy/MM/dd"))
                If Date.Now.Date > maxDate Then
                    flagShowWarningExpirationPeriod = True
                    MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("E0001M0012") & "(Code:004)",
                                                              Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                End If
                userRegist(Me)
                If (flagShowWarningExpirationPeriod) Then
                    End
                End If
            Catch ex As Exception

            End Try

        ElseIf LicenseManager.IsUseExpiration = False AndAlso LicenseManager.IsRegist Then
            Try

                ' Chr(13) & Chr(10) pairs build the line breaks; remaining days come from
                ' UsePeriodDaySub, not UsePeriodDay.
                Dim msg As String = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("E0001M0013") & "." & Chr(13) & Chr(10) &
                    Chr(13) & Chr(10) & "Expiration date is " & LicenseManager.UseExpirationdate.ToShortDateString & Chr(13) & Chr(10) &
                    "Your PC date is " & Date.Now.Date.ToShortDateString & Chr(13) & Chr(10) & Chr(13) & Chr(10) &
                    "Remaining " & LicenseManager.UsePeriodDaySub.ToString & "days."
                closeSplash()
                If (MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Stop) = Windows.Forms.DialogResult.OK) Then
                    userRegist(Me)
                End If

            Catch ex As Exception

            End Try
        End If
        ' Blocks until the main window closes; only then are the usage log written and the owned
        ' objects disposed.
        Application.Run(_mainWindow)
        CreateLogFile(dateStartupTime)
        CloseProcess()
    End Sub

    ''' <summary>
    ''' _helpProvider is disposed without a Nothing check, which every caller meets because each one
    ''' runs after Run creates it. Clearing the shared _licenseManager makes Root.LicenseManager
    ''' return Nothing from then on.
    ''' </summary>
    Private Shadows Sub CloseProcess()
        _helpProvider.Dispose()
        _helpProvider = Nothing
        If _mainWindow IsNot Nothing Then
            _mainWindow.Dispose()
            _mainWindow = Nothing
        End If
        If _appConfig IsNot Nothing Then
            _appConfig.Dispose()
            _appConfig = Nothing
        End If
        If _temporaryFiles IsNot Nothing Then
            _temporaryFiles.Dispose()
            _temporaryFiles = Nothing
        End If
        If _imageManager IsNot Nothing Then
            _imageManager.Dispose()
            _imageManager = Nothing
        End If
        If _licenseManager IsNot Nothing Then
            _licenseManager.Dispose()
            _licenseManager = Nothing
        End If

    End Sub
#End Region
    Private Sub ShiftKeyPlese(ByVal keyPress As Boolean)
    End Sub
#Region "ログ書込み関数"
    ''' <summary>
    ''' Builds one usage record, passes each field through SecretCulture, serializes it to JSON,
    ''' deletes every existing .json file in the log folder and writes the new one, so normally only
    ''' the latest record remains.
    ''' </summary>
    Private Sub CreateLogFile(ByVal dateStartupTime As Date)
        Dim logtype As String = "1" ' logtype 固定
        Dim appregion As String = "Europe"
        Dim appversion As String = ""
        Dim registrationid As String = LicenseManager.UserConfig.RegId
        Dim startdt As String = dateStartupTime.ToString("yyyy/MM/dd HH:mm:ss")
        Dim usetime As String = ""

        ' アプリのバージョン情報
        Dim separateversion() As String = Split(Application.ProductVersion.ToString(), ".", , CompareMethod.Binary)
        If separateversion.Length >= 3 Then
            appversion = separateversion(0) & "." & separateversion(1) & "." & separateversion(2)
        End If
        ' アプリの使用時間
        Dim timespanTime As TimeSpan
        timespanTime = Date.Now - dateStartupTime
        ' An empty format gives the constant pattern [d.]hh:mm:ss[.fffffff]. For
        ' "1.02:03:04.5000000" the "." split has three parts, so the days are folded into hours:
        ' "1.02" becomes 24+2=26, and the fraction is cut from the last part, giving "26:03:04".
        Dim usetimeString As String = timespanTime.ToString("")
        Dim TermAndTime() As String = usetimeString.Split(".")
        Dim Temp() As String = usetimeString.Split(":")
        If TermAndTime.Length > 2 Then
            Temp(0) = Temp(0).Replace(TermAndTime(0) & ".", "")
            Dim temp_inttime As Integer = CInt(TermAndTime(0)) * 24
            Temp(0) = (temp_inttime + CInt(Temp(0))).ToString()
        End If
        ' Without days, "02:03:04.5000000" splits into two parts on "."; removing ".5000000" from
        ' the last colon part gives "02:03:04".
        Temp(Temp.Length - 1) = Temp(Temp.Length - 1).Replace("." & TermAndTime(TermAndTime.Length - 1), "")
        For dVal = 0 To Temp.Length - 1
            If usetime <> "" Then
                usetime = usetime & ":"
            End If
            usetime = usetime & Temp(dVal)
        Next

        ' 成功時、json出力
        Dim jsonString As String = ""
        Dim Product = New ST.Common.ProductManage

        Product.LogInfoInData = New ST.Common.ProductManage.LogInfoAPIInData

        ' Every field, including fixed values such as "Europe", goes into the JSON only after the
        ' SecretCulture conversion.
        Product.LogInfoInData.logtype = SecretCulture(logtype)
        Product.LogInfoInData.appregion = SecretCulture(appregion)
        Product.LogInfoInData.appversion = SecretCulture(appversion)
        Product.LogInfoInData.registrationid = SecretCulture(registrationid)
        Product.LogInfoInData.startdt = SecretCulture(startdt)
        Product.LogInfoInData.usetime = SecretCulture(usetime)

        jsonString = Product.CreateJson(Product.LogInfoInData)

        Dim filepath As String = ""
        ' The folder is the local application data folder plus four constant segments from
        ' AppDeclare.Constants, created when it is missing.
        filepath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        ' C:\Users\<USER>\<GROUP>\<APP>\1_0_0_0\user_data\AppUsageRecordLog\
        filepath = IO.Path.Combine(filepath, ST.Common.AppDeclare.Constants.CompanyName)
        filepath = IO.Path.Combine(filepath, ST.Common.AppDeclare.Constants.ApplicationSeriesName)
        filepath = IO.Path.Combine(filepath, ST.Common.AppDeclare.Constants.UserDataDirectory)
        filepath = IO.Path.Combine(filepath, ST.Common.AppDeclare.Constants.AppUsageRecordLogDirectory)

        If (Directory.Exists(filepath) = False) Then
            Directory.CreateDirectory(filepath)
        End If

        ' 過去のログの削除
        Dim files() As String = IO.Directory.GetFiles(filepath, "*.json", SearchOption.TopDirectoryOnly)
        ' ファイル一覧を表示する
        For Each fileNameString As String In files
            ' A file that cannot be deleted is skipped silently, and the remaining files are still
            ' processed.
            Try
                ' ファイルを削除する
                IO.File.Delete(fileNameString)
            Catch ex As Exception

            End Try

        Next

        '保存先のフォルダーパス、保存するファイル名、書き込む文字列を指定する
        My.Computer.FileSystem.WriteAllText(
            System.IO.Path.Combine(filepath, Date.Now.ToString("yyyyMMddhhmmss") & ".json"),
             jsonString, False)

    End Sub

    ''' <summary>
    ''' Each character's Asc code plus 127 is written as hex padded to four digits: "A" gives
    ''' 65+127=192, which is "C0" and then "00C0". The output is four times as long as the input,
    ''' and an empty source returns an empty string.
    ''' </summary>
    Private Function SecretCulture(ByVal source As String) As String
        Dim convString As String = ""
        For i = 0 To source.Length - 1
            Dim tmp As String = Hex(CInt(Asc(source.Substring(i, 1))) + 127).PadLeft(4, "0")
            convString &= tmp
        Next
        Return convString
    End Function

#End Region
    Private Sub Loadthread(ByVal lg As Object)
        ' The argument is the boxed LanguageKeys from Run; CInt unboxes it before it is assigned
        ' back to the enum.
        Dim languageKey As GlobalModule.LanguageKeys = CInt(lg)
        Model.FixedDatas.Load(Application.StartupPath, languageKey)

    End Sub
    ''' <summary>
    ''' A splash that raises CloseSplash is closed and disposed through the same path as Run's own
    ''' calls.
    ''' </summary>
    Private Sub _splashScreen_CloseSplash() Handles _splashScreen.CloseSplash
        closeSplash()
    End Sub
#Region "スプラッシュスクリーン関連"
    Public Shadows Property SplashScreen() As SplashScreen
        Get
            Return _splashScreen
        End Get
        Set(ByVal value As SplashScreen)
            _splashScreen = value
        End Set
    End Property
    ''' <summary>
    ''' After the first call the field is Nothing, so later calls do nothing.
    ''' </summary>
    Public Shadows Sub closeSplash()
        If (_splashScreen IsNot Nothing) Then
            _splashScreen.Close()
            _splashScreen.Dispose()
            _splashScreen = Nothing
        End If
    End Sub
#End Region

#Region "プロパティ"
    Friend ReadOnly Property HelpProvider() As HelpProvider
        Get
            Return _helpProvider
        End Get
    End Property

    Friend Sub SetHelpTopic(ByVal ctl As System.Windows.Forms.Control, ByVal TopicId As VALVIRIO.SystemDrawing.Model.HelpTopicIDs) Implements VALVIRIO.SystemDrawing.Model.IDialogArgs.SetHelpTopic
    End Sub

    Friend ReadOnly Property TemporaryFiles() As VALVIRIO.SystemDrawing.Model.TemporaryFiles
        Get
            Return _temporaryFiles
        End Get
    End Property

    Public ReadOnly Property AppConfig() As VALVIRIO.SystemDrawing.Model.AppConfig Implements VALVIRIO.SystemDrawing.Model.IDialogArgs.AppConfig
        Get
            Return _appConfig
        End Get
    End Property

    Public ReadOnly Property ImageManager() As VALVIRIO.SystemDrawing.Model.ImageManager Implements VALVIRIO.SystemDrawing.Model.IDialogArgs.ImageManager
        Get
            Return _imageManager
        End Get
    End Property

    ''' <summary>
    ''' Private on Root itself, but callers holding an IDialogArgs reach the shared license manager
    ''' through it.
    ''' </summary>
    Private ReadOnly Property DialogArgsLicenseManager As LicenseManager Implements IDialogArgs.LicenseManager
        Get
            Return _licenseManager
        End Get
    End Property

    Public Property ModeLessOpen As Boolean Implements IDialogArgs.ModeLessOpen

    ''' <summary>
    ''' Passes the current _appConfig, which is Nothing until Run has built it.
    ''' </summary>
    Public Sub InitializeImageManager()
        _imageManager = New VALVIRIO.SystemDrawing.Model.ImageManager(_appConfig)
    End Sub

    ''' <summary>
    ''' Relies on InitializeImageManager having been called, since _imageManager starts as Nothing.
    ''' </summary>
    Public Sub DispozeImageManager()
        _imageManager.DispozeImages()
    End Sub
    ''' <summary>
    ''' The getter returns Nothing until the main window exists; after that it defers to the window.
    ''' </summary>
    Public Property ActiveDocument() As Model.Document Implements VALVIRIO.SystemDrawing.Model.IDialogArgs.ActiveDocument
        Get
            If (_mainWindow Is Nothing) Then
                Return Nothing
            Else
                Return _mainWindow.ActiveDocument
            End If
        End Get
        Set(value As Model.Document)
            _document = value

        End Set
    End Property
    Public ReadOnly Property Dialogs() As Dialogs
        Get
            Return _dialogs
        End Get
    End Property

    Public Shadows Property MainWindow() As MainWindow
        Get
            Return _mainWindow
        End Get
        Set(ByVal value As MainWindow)
            _mainWindow = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing before any Root is constructed and again after CloseProcess.
    ''' </summary>
    Public Shared ReadOnly Property LicenseManager() As LicenseManager
        Get
            Return _licenseManager
        End Get
    End Property
    Public Shared ReadOnly Property AppDeclare As AppDeclare
        Get
            Return _AppDeclare
        End Get
    End Property
#End Region
    Public Event ActiveSystemChanged(ByVal activeSystem As VALVIRIO.SystemDrawing.Model.TubingSystem)
    ''' <summary>
    ''' Lets any caller holding the Root notify ActiveSystemChanged subscribers.
    ''' </summary>
    Public Sub OnActiveSystemChanged(ByVal activeSystem As VALVIRIO.SystemDrawing.Model.TubingSystem)
        RaiseEvent ActiveSystemChanged(activeSystem)
    End Sub


#Region "Asposeのライセンスファイルに必要なデータを付与"
    ''' <summary>
    ''' License files are loaded by file name, and any failure is swallowed so startup continues.
    ''' The Cells DPI is fixed at 96 before its license is set.
    ''' </summary>
    Private Shared Sub SetLicenseOfAsposeDlls()
        Try


            Dim lastestLisence_new As New Aspose.Pdf.License '' embeddedなし版（最新）
            '' 現状最新のライセンスファイルを持つことができたのでこちらを採用いたします
            lastestLisence_new.SetLicense("Aspose.Pdf.lic")
            lastestLisence_new.Embedded = True
            Aspose.Cells.CellsHelper.DPI = 96
            Dim asposecellLisence As New Aspose.Cells.License
            asposecellLisence.SetLicense("Aspose.Cells.lic")
        Catch ex As Exception

        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Picks the access type in order: NEEDCHECK gives reRegistration while waiting for a result,
    ''' otherwise reclaimedReRegistration; a deleted user gets newRegistration, unsent data gets
    ''' unsentReRegistration, a registered user gets reRegistration, and anything else stays
    ''' newRegistration.
    ''' </summary>
    Public Shared Sub userRegist(ByVal _root As Model.IDialogArgs)
        Dim accessType As UserRegistration.AccessTypes = UserRegistration.AccessTypes.newRegistration
        If (LicenseManager.UserConfig.DataStatusFlg = ST.Common.DetaStatusClass.DetaStatus.NEEDCHECK_STATUS) Then
            If LicenseManager.UserConfig.WaitForResultFlg Then
                accessType = UserRegistration.AccessTypes.reRegistration
            Else
                accessType = UserRegistration.AccessTypes.reclaimedReRegistration
            End If
        ElseIf LicenseManager.UserConfig.DataStatusFlg = ST.Common.DetaStatusClass.DetaStatus.DELUSER_STATUS Then
            accessType = UserRegistration.AccessTypes.newRegistration
        ElseIf LicenseManager.IsUnSentDataFlg Then
            accessType = UserRegistration.AccessTypes.unsentReRegistration
        ElseIf LicenseManager IsNot Nothing _
            AndAlso LicenseManager.IsRegist Then
            accessType = UserRegistration.AccessTypes.reRegistration
        End If

        ' The loop alternates between the agreement dialog and the registration dialog; pressing
        ' Previous in registration returns to the agreement dialog.
        Dim canClosed As Boolean = False
        Dim targetResult As DialogResult = DialogResult.None
        Dim targetUserRegistrationSCC As New UserRegistrationScalable
        Dim targetUserRegistration As New UserRegistration(_root, accessType)
        targetUserRegistration.CanPrevious = True
        Dim isFirstShowAgree As Boolean = False

        ' Expired means registered with UsePeriodDay equal to -1; an expired user can only finish
        ' by ending the process.
        Dim isExpired As Boolean = LicenseManager.IsRegist AndAlso LicenseManager.UsePeriodDay = -1


        ' Registered users skip the first agreement display: Agree is preset True, so the first
        ' pass goes straight to the registration dialog.
        If LicenseManager.IsRegist Then
            isFirstShowAgree = True

        End If
        Do While Not canClosed


            If LicenseManager.IsRegist Then
                targetUserRegistrationSCC.Agree = True
                If isExpired Then
                    targetUserRegistrationSCC.IsReadOnly = False
                Else
                    targetUserRegistrationSCC.IsReadOnly = True
                End If

            End If

            If isFirstShowAgree = False Then
                targetResult = targetUserRegistrationSCC.ShowDialog
            Else
                isFirstShowAgree = False
            End If

            ' Read-only or expired agreement dialogs lead to registration whatever they return;
            ' declining the agreement ends the process.
            If targetResult = DialogResult.OK OrElse targetUserRegistrationSCC.IsReadOnly OrElse isExpired Then
                If (targetUserRegistrationSCC.Agree) Then
                    targetResult = targetUserRegistration.ShowDialog()
                    If (targetUserRegistration.Previous = False) Then
                        If isExpired Then
                            targetUserRegistrationSCC.Dispose()
                            targetUserRegistration.Dispose()
                            End
                        Else
                            canClosed = True
                        End If
                    End If
                Else
                    targetUserRegistrationSCC.Dispose()
                    targetUserRegistration.Dispose()
                    End
                End If
            Else
                ' An OK result cannot reach this branch, so a cancelled agreement closes the loop
                ' here unless the user is expired, in which case the process ends.
                If Not LicenseManager.IsNewUserEntry AndAlso Not targetResult = DialogResult.OK Then
                    If isExpired Then
                        targetUserRegistrationSCC.Dispose()
                        targetUserRegistration.Dispose()
                        End
                    Else
                        canClosed = True
                    End If
                Else
                    canClosed = True
                End If
            End If
        Loop
        ' On a normal exit both dialogs are disposed here; every other exit ends the process after
        ' its own disposal.
        targetUserRegistrationSCC.Dispose()
        targetUserRegistration.Dispose()
    End Sub
End Class
