' Provides the setup-time installer for the application, along with the generated settings
' singleton, registry and file helpers, and folder-name constants. Install runs the base installer
' and reads the region data directory. Uninstall deletes that directory, then reads an
' InstallFolder value under each brand/region registry key that RegionRegPath builds. Only when no
' checked key has that value does it remove the shared Pictures folder and dataType.txt under the
' user data directory. The AppDeclare object is created in the constructor and kept in a shared
' field, so both overrides depend on construction having run first.
Imports System.Configuration.Install
Imports System.ComponentModel
Imports Microsoft.Win32
Imports ST.Common

Namespace My

    ''' <summary>
    ''' 自動生成のアプリケーション設定クラス
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.14.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Synchronized wraps the single instance so that property access from several threads is
        ''' serialized, and Default hands out this same object on every call.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings() _
                ), MySettings)

#Region "My.Settings 自動保存機能"
#If _MyType = "WindowsForms" Then
        ''' <summary>
        ''' Set once the Shutdown handler is attached, so repeated calls to Default never attach it
        ''' a second time.
        ''' </summary>
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            ' Saves only when the application is set to save settings on exit; otherwise changes
            ' made at run time are not written at shutdown.
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
                   ' Double-checked locking: the outer test skips the lock on later calls, and the
                   ' inner test stops two threads that both passed the outer test from each adding
                   ' the handler.
                   If Not addedHandler Then
                        SyncLock addedHandlerLockObject
                            If Not addedHandler Then
                                AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                                addedHandler = True
                            End If
                        End SyncLock
                    End If
#End If
                Return defaultInstance
            End Get
        End Property
    End Class
End Namespace

<RunInstaller(True)> Public Class CustomInstaller
    Inherits Installer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Shared, so every installer instance overwrites the same object; Install and Uninstall both
    ''' read it and rely on the constructor having assigned it.
    ''' </summary>
    Private Shared _AppDeclare As AppDeclare = Nothing
    Public Sub New()

        '===================================================================
        ' インスタンス初期化
        InitializeComponent()
        ' Binds the data-directory lookups used by Install and Uninstall to the TC_PrintDatas
        ' application entry.
        _AppDeclare = New AppDeclare(AppDeclare.Applications.TC_PrintDatas)

    End Sub
    ''' <summary>
    ''' 親クラスのメソッドをオーバーライド
    '''   親クラスの処理に、オーバーライド元処理を追加または前後入れ替え.
    ''' </summary>
    ''' <param name="stateSaver">状態を保存するコレクションを含む IDictionarye は、.このコレクションは、インストール時にクリエイトされ、アンインストール時に利用されます.</param>
    ''' <remarks></remarks>
    <System.Security.Permissions.SecurityPermission( _
System.Security.Permissions.SecurityAction.Demand)> _
    Public Overrides Sub Install(ByVal stateSaver As System.Collections.IDictionary)

        ' 親クラスのInstallメソッド実行.
        MyBase.Install(stateSaver)

        Dim tmp = _AppDeclare.UserRegionDataDirectory.ToString

        '--------------------------------------------------------------------
        '   アプリ追加処理

        ' マスター画像のコピーは通知サービス起動時に行うことに決定(XバージョンからPrintDatasフォルダは作らない。Xバージョンを起動するとﾏｽﾀｰ画像を読み込む
        ' Xバージョンで動作確認していない画像を使わせないようにした。起動してないということはファイルがない = Xバージョンで対応出来ないから新しいマスター画像は使えない
        ' という発想)。しかしアンインストール時はいつ起動していたか分からないので通知サービス停止後にフォルダを消去している

    End Sub
    ''' <summary>
    ''' 親クラスのメソッドをオーバーライド
    '''   親クラスの処理に、オーバーライド元処理を追加または前後入れ替え.
    ''' </summary>
    ''' <param name="savedState">インストール用の状態が含まれている IDictionarye.このコレクションは、インストール時にクリエイトされ、アンインストール時に利用されます.</param>
    ''' <remarks></remarks>
    <System.Security.Permissions.SecurityPermission( _
    System.Security.Permissions.SecurityAction.Demand)> _
    Public Overrides Sub Uninstall(ByVal savedState As System.Collections.IDictionary)

        '--------------------------------------------------------------------
        '   アプリ追加処理
        ' ディレクトリを全て消す
        ' マスター画像のコピーは通知サービス起動時に行うことに決定(XバージョンからPrintDatasフォルダは作らない。Xバージョンを起動するとﾏｽﾀｰ画像を読み込む
        ' Xバージョンで動作確認していない画像を使わせないようにした。起動してないということはファイルがない = Xバージョンで対応出来ないから新しいマスター画像は使えない
        ' という発想)。しかしアンインストール時はいつ起動していたか分からないので通知サービス停止後にフォルダを消去している
        '   TCSTフォルダだけ作られて中は空っぽの場合がある

        Dim dir_sub As String

        ' UserdataDir\PrintDatasを削除
        dir_sub = _AppDeclare.UserRegionDataDirectory.ToString
        ' The recursive flag removes the contents as well. If the folder is missing or a file is
        ' locked, TryFolderDelete returns False, which is ignored so uninstall carries on.
        TryFolderDelete(dir_sub, True)

        ' Each key is opened read-only beneath HKEY_LOCAL_MACHINE, so every RegionRegPath.Value
        ' has to be a path relative to that hive.
        Dim baseRegKey = Registry.LocalMachine
        ' Each entry is a brand/region pair whose registry key shows that another installation may
        ' still use the shared picture data.
        Dim regionPaths As New List(Of RegionRegPath)
        regionPaths.Add(New RegionRegPath(AppDeclare.Brands.Solvimex, AppDeclare.FirstRegions.Europe))
        regionPaths.Add(New RegionRegPath(AppDeclare.Brands.Solvimex, AppDeclare.FirstRegions.Japan))
        regionPaths.Add(New RegionRegPath(AppDeclare.Brands.Solvimex, AppDeclare.FirstRegions.MiddleEast))
        regionPaths.Add(New RegionRegPath(AppDeclare.Brands.Solvimex, AppDeclare.FirstRegions.Russia))
        regionPaths.Add(New RegionRegPath(AppDeclare.Brands.Solvimex, AppDeclare.FirstRegions.SEAsia))
        regionPaths.Add(New RegionRegPath(AppDeclare.Brands.Solvimex, AppDeclare.FirstRegions.UK))
        regionPaths.Add(New RegionRegPath(AppDeclare.Brands.Solvimex, AppDeclare.FirstRegions.USA))
        regionPaths.Add(New RegionRegPath(AppDeclare.Brands.Carrier, AppDeclare.FirstRegions.Japan))
        regionPaths.Add(New RegionRegPath(AppDeclare.Brands.Carrier, AppDeclare.FirstRegions.UK))

        ' Becomes True at the first checked key with a non-empty InstallFolder value, and the loop
        ' then exits, because one match is enough to keep the shared files.
        Dim dataExists As Boolean = False
        For Each rPath In regionPaths
            Dim doCheck As Boolean = True
            ' The Solvimex Japan entry is listed but never checked, so its registration alone
            ' never keeps the shared Pictures folder and dataType.txt.
            If rPath.Brand = AppDeclare.Brands.Solvimex AndAlso rPath.Region = AppDeclare.FirstRegions.Japan Then
                doCheck = False
            End If
            If doCheck Then
                Dim s As String
                ' A missing key, a missing value or a read error all yield the empty default,
                ' which counts as not installed.
                s = GetRegStringValue(baseRegKey, rPath.Value, "InstallFolder", "")
                If s.Length > 0 Then
                    dataExists = True
                    Exit For
                End If
            End If
        Next

        ' For example, if any single checked key still has InstallFolder set, Pictures and
        ' dataType.txt are kept; if none has it, both are removed.
        If Not dataExists Then
            ' UserdataDir\Picturesを削除
            Dim path = System.IO.Path.Combine(_AppDeclare.UserDataDirectory.ToString, PictureDir)
            ' Deleting Pictures recursively also removes the OutdoorUnits and IndoorUnits
            ' subfolders named in Constants, because they sit inside it.
            TryFolderDelete(path, True)

            Dim filePath = System.IO.Path.Combine(_AppDeclare.UserDataDirectory.ToString, "dataType.txt")
            If System.IO.File.Exists(filePath) Then
                TryFileDelete(filePath)
            End If
        End If

        ' 親クラスのUninstallメソッド実行.
        MyBase.Uninstall(savedState)

    End Sub

    ''' <summary>
    ''' フォルダを削除する
    ''' </summary>
    ''' <param name="folderPath"></param>
    ''' <param name="recursive"></param>
    ''' <returns>削除できた場合True</returns>
    ''' <remarks></remarks>
    Private Function TryFolderDelete(ByVal folderPath As String, ByVal recursive As Boolean) As Boolean
        ' Starts False, so any exception leaves False as the result. Examples are a missing
        ' folder, a non-empty folder when recursive is False, or denied access.
        Dim res As Boolean = False
        Try
            System.IO.Directory.Delete(folderPath, recursive)
            res = True
        Catch ex As Exception
        End Try
        Return res
    End Function

    ''' <summary>
    ''' ファイルを削除する
    ''' </summary>
    ''' <param name="filePath"></param>
    ''' <returns>削除できた場合True</returns>
    ''' <remarks></remarks>
    Private Function TryFileDelete(ByVal filePath As String) As Boolean
        ' Same pattern as TryFolderDelete: the result is True only when File.Delete returns
        ' without throwing.
        Dim res As Boolean = False
        Try
            System.IO.File.Delete(filePath)
            res = True
        Catch ex As Exception
        End Try
        Return res
    End Function

#Region " Component Designer generated code "

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        ' The Finally block makes sure the base Installer is disposed even when disposing the
        ' component container throws.
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'インストーラーに必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

#End Region

    ''' <summary>
    ''' レジストリクラスPath
    ''' </summary>
    ''' <remarks></remarks>
    Public Class RegPath
        ''' <summary>
        ''' Registry paths are relative to HKEY_LOCAL_MACHINE. For example, Solvimex with USA
        ''' gives "SOFTWARE\Solvimex Carrier Corporation\TCST\USA\1.2\SystemDrawing\Setup".
        ''' </summary>
        Public Shared ReadOnly RootPath As String = "SOFTWARE\Solvimex Carrier Corporation\TCST"
        ''' <summary>
        ''' Solvimex keys sit directly under RootPath, while Carrier keys sit under an extra
        ''' "\Carrier" level.
        ''' </summary>
        Public Shared ReadOnly BrandRootSolvimex As String = RootPath & ""
        ''' <summary>
        ''' Example: Carrier with UK gives RootPath &amp; "\Carrier\UK" &amp; AppSubPath.
        ''' </summary>
        Public Shared ReadOnly BrandRootCarrier As String = RootPath & "\Carrier"
        Public Shared ReadOnly AppSubPath As String = "\1.2\SystemDrawing\Setup"

    End Class

    ''' <summary>
    ''' 作成リージョン登録パス定義
    ''' </summary>
    ''' <remarks></remarks>
    Public Class RegionRegPath
        Property Brand As AppDeclare.Brands = -1
        Property Region As AppDeclare.FirstRegions = -1

        Property Value As String = ""

        Public Sub New(ByVal brand As AppDeclare.Brands, ByVal region As AppDeclare.FirstRegions)
            Me.Brand = brand
            Me.Region = region

            Me.Value = ""
            ' A brand that matches neither case leaves Value empty before the region part, so the
            ' path then starts with a backslash.
            Select Case brand
                Case AppDeclare.Brands.Solvimex
                    Me.Value = Me.Value & RegPath.BrandRootSolvimex
                Case AppDeclare.Brands.Carrier
                    Me.Value = Me.Value & RegPath.BrandRootCarrier
            End Select
            ' Carrier Japan is registered under "\Euro", not "\Japan", giving
            ' "SOFTWARE\Solvimex Carrier
            ' Corporation\TCST\Carrier\Euro\1.2\SystemDrawing\Setup".
            If Me.Brand = AppDeclare.Brands.Carrier AndAlso Me.Region = AppDeclare.FirstRegions.Japan Then
                Me.Value = Me.Value & "\Euro" & RegPath.AppSubPath
            Else
                ' ToString gives the enum member name, so the registry key names must match the
                ' FirstRegions member names exactly; for example, USA appends
                ' "\USA\1.2\SystemDrawing\Setup".
                Me.Value = Me.Value & "\" & Me.Region.ToString & RegPath.AppSubPath
            End If
        End Sub
    End Class
End Class

''' <summary>
''' インストーラー ツール クラス
''' </summary>
''' <remarks></remarks>
Friend Module InstallTools


    ''' <summary>
    ''' Returns defaultValue when the key or value is absent or when any exception occurs. A
    ''' non-string value makes DirectCast throw before res is assigned, so the default is kept in
    ''' that case too.
    ''' </summary>
    Public Function GetRegStringValue( _
        ByVal parentKey As Microsoft.Win32.RegistryKey, _
        ByVal regKeyPath As String, _
        ByVal valueName As String, _
        ByVal defaultValue As String) As String

        Dim res As String = defaultValue
        Dim regKey As Microsoft.Win32.RegistryKey = Nothing

        Try
            regKey = parentKey.OpenSubKey(regKeyPath, False)
            If Not regKey Is Nothing Then
                res = DirectCast(regKey.GetValue(valueName, defaultValue), String)
            End If
        Catch ex As Exception
        End Try

        ' The key is closed outside the first Try so that it is released even when reading the
        ' value failed, and errors on close are ignored.
        If Not regKey Is Nothing Then
            Try
                regKey.Close()
            Catch ex As Exception
            End Try
        End If

        Return res
    End Function

    ''' <summary>
    ''' Returns Nothing on success, or else the first exception raised. If creating the destination
    ''' directory fails, the copy is not attempted, and an existing destination file is overwritten.
    ''' </summary>
    Public Function TryCopyFile(ByVal sourceFilePath As String, ByVal destFilePath As String) As Exception
        Dim ex As Exception = Nothing
        Try
            Dim dirName As String
            dirName = System.IO.Path.GetDirectoryName(destFilePath)
            ' Creates any missing folders on the destination path so that File.Copy does not fail
            ' for lack of a parent directory.
            If Not System.IO.Directory.Exists(dirName) Then
                System.IO.Directory.CreateDirectory(dirName)
            End If
        Catch ex1 As Exception
            ex = ex1
        End Try

        If ex Is Nothing Then
            Try
                System.IO.File.Copy(sourceFilePath, destFilePath, True)
            Catch ex2 As Exception
                ex = ex2
            End Try
        End If
        Return ex
    End Function
    ''' <summary>
    ''' Returns Nothing when the delete succeeds and otherwise returns the exception itself, so a
    ''' caller can see the cause instead of only a Boolean.
    ''' </summary>
    Public Function TryDeleteFolder(ByVal folderPath As String, ByVal recursive As Boolean) As Exception
        Dim ex As Exception = Nothing
        Try
            System.IO.Directory.Delete(folderPath, recursive)
        Catch ex1 As Exception
            ex = ex1
        End Try
        Return ex
    End Function

End Module

''' <summary>
''' 共通定数定義クラス
''' </summary>
''' <remarks></remarks>
Public Module Constants


    ''' <summary>
    ''' ソースディレクトリキー登録値名.
    ''' </summary>
    Public Const SourceDirRegValueName As String = "SourceDir"

    ''' <summary>
    ''' インストールディレクトリキー登録値名.
    ''' </summary>
    Public Const InstallDirRegValueName As String = "InstallDir"

    ''' <summary>
    ''' マスター画像フォルダ名.
    ''' </summary>
    Public Const MasterDataDir As String = "MasterDatas"
    ''' <summary>
    ''' A folder name relative to the user data directory; Uninstall joins it to UserDataDirectory
    ''' with Path.Combine.
    ''' </summary>
    Public Const PictureDir As String = "Pictures"
    Public Const PictureOutdoorUnitDataDir As String = "Pictures\OutdoorUnits"
    Public Const PictureIndoorUnitDataDir As String = "Pictures\IndoorUnits"
    Public Const DxfDataDir As String = "DxfData"
    Public Const DxfDataDir2 As String = "DxfData2"

End Module
