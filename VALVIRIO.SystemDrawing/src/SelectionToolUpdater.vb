Imports System.IO
Imports System.Net
Imports VALVIRIO.SystemDrawing.Model

''' <summary>
''' セレクションツールアップデート
''' Lists the files the licence server offers (LicenseManager.latestVersionUpdaterInfo) and
''' downloads them: master files into the master data folder, distribution files beside the
''' application, and an application installer into the temporary folder, which is then started.
''' OK means every file was downloaded; MustAppEnd then tells the caller to close for the installer.
''' </summary>
Public Class SelectionToolUpdater
    Inherits DialogBaseBase

    Public Sub New(ByVal root As Root)
        MyBase.New(root)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        '共通処理で各コントロールのテキスト、Tag名を設定する
        Me.initializeWindow(Me)

        Dim info = Root.LicenseManager.latestVersionUpdaterInfo
        For Each url As String In info.applications
            _filesListBox.Items.Add(url)
        Next
        For Each url As String In info.masterfiles
            _filesListBox.Items.Add(url)
        Next
        For Each url As String In info.distfiles
            _filesListBox.Items.Add(url)
        Next
    End Sub

    ''' <summary>
    ''' An application installer was downloaded and started.
    ''' </summary>
    Public Property MustAppEnd As Boolean = False

    ''' <summary>
    ''' Stops at the first failed download with its reason; files already downloaded stay.
    ''' </summary>
    Private Sub _updateButton_Click(sender As Object, e As EventArgs) Handles _updateButton.Click
        Dim info = Root.LicenseManager.latestVersionUpdaterInfo
        Me.Cursor = Cursors.WaitCursor
        Try
            Using client As New WebClient
                For Each url As String In info.masterfiles
                    download(client, url, Root.AppDeclare.MasterRegionDataRootPath)
                Next
                For Each url As String In info.distfiles
                    download(client, url, Application.StartupPath)
                Next
                For Each url As String In info.applications
                    Process.Start(download(client, url, Path.GetTempPath()))
                    MustAppEnd = True
                Next
            End Using
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End Try
        Me.Cursor = Cursors.Default
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Function download(ByVal client As WebClient, ByVal url As String, ByVal folder As String) As String
        Dim filePath As String = Path.Combine(folder, Path.GetFileName(New Uri(url).LocalPath))
        Directory.CreateDirectory(folder)
        client.DownloadFile(url, filePath)
        Return filePath
    End Function

End Class
