' Builds the fixed table of SPC calculation formulas when the collection is constructed. It looks
' for CalcSPCData.dat in a CalcSpcData folder under the application startup path and decrypts it
' to a CSV in a temporary folder. It then reads that CSV line by line, and each line that is not a
' comment becomes one FixedCalcSpcData, keyed by its first column and filled by StoreData. Once
' loading succeeds, the temporary folder and its container are removed and disposed. If the folder
' does not exist, nothing is loaded and the collection stays empty.
Imports System.IO

''' <summary>
''' 計算式一覧
''' </summary>
Public Class FixedCalcSpcDatas
    Inherits DataFixedKeyCollectionBase(Of FixedCalcSpcDatas, Integer, FixedCalcSpcData)

#Region "定数定義"

    Private Const _calcSpcDataFolder As String = "CalcSpcData"
    Private Const _calcSpcDataFileName As String = "CalcSPCData"
    Private Const _csvExtension As String = ".csv"
    Private Const _decryptionPassWord As String = "<decryption-password>"
    Private Const _datExtension As String = ".dat"
#End Region

#Region "メンバー変数"
    Private _applicationStartUpPath As String = ""
    Private _csvFiles As List(Of String) = Nothing
#End Region


    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _applicationStartUpPath = My.Application.Info.DirectoryPath
        Dim calcSpcDataPath As String = Path.Combine(FixedDatas.Application_StartupPath, _calcSpcDataFolder)
        Dim calcSpcDataFullPath = ""
        ' Only the folder's existence decides the path; an empty path means the folder was not
        ' found and loading is skipped.
        If System.IO.Directory.Exists(calcSpcDataPath) Then
            calcSpcDataFullPath = System.IO.Path.Combine(calcSpcDataPath, _calcSpcDataFileName & _datExtension)
        End If

        If calcSpcDataFullPath.Length > 0 Then

            '仮想フォルダを作成する(temporaryFolder)
            Dim FDataTemFiles As New TemporaryFiles
            '最初にテンポラリフォルダを作成する
            Dim FDataTemFolder As TemporaryFile = FDataTemFiles.AddFolder()
            ' The decrypted CSV has the same base name as the .dat file, with a .csv extension,
            ' inside the new temporary folder.
            Dim calcSpcDataCSVFile As String = System.IO.Path.Combine(FDataTemFolder.FullPath, _calcSpcDataFileName & _csvExtension)
            FixedWeatherData.DecryptFile(calcSpcDataFullPath, calcSpcDataCSVFile, _decryptionPassWord)

            If Not FDataTemFolder Is Nothing Then
                LoadData(calcSpcDataCSVFile)
                If Not FDataTemFolder Is Nothing Then
                    ' The folder is taken out of its owner collection before it is disposed, and
                    ' then the container itself is disposed.
                    FDataTemFolder.OwnerCollection.Remove(FDataTemFolder)
                    FDataTemFolder.Dispose()
                    FDataTemFolder = Nothing
                    FDataTemFiles.Dispose()
                    FDataTemFiles = Nothing
                End If
            Else
                Dim ex As New Exception("temporary Creat Error")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Supplies the item type for this collection: a FixedCalcSpcData tied to this collection and
    ''' the given key.
    ''' </summary>
    Protected Overrides Function CreateItem(key As Integer) As Object
        Return New FixedCalcSpcData(Me, key)
    End Function

    ''' <summary>
    ''' データの読み込み処理
    ''' </summary>
    ''' <param name="dataPath">ファイルパス</param>
    Private Sub LoadData(ByVal dataPath As String)

        ' The current culture is saved and replaced by ja-JP so that the Decimal parsing in
        ' StoreData reads numbers the same way on any machine. The Finally block restores the
        ' culture even when reading throws.
        Dim lineBuffer As String = ""
        'カルチャの設定を退避する
        Dim currentCultureInfo As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
        '必要なカルチャに一時的に設定する
        System.Globalization.CultureInfo.CurrentCulture = New System.Globalization.CultureInfo("ja-JP")
        Try
            ' The decrypted file is read as Shift_JIS text.
            Using sr As New StreamReader(dataPath, System.Text.Encoding.GetEncoding("Shift_Jis"))
                lineBuffer = sr.ReadLine
                While (Not lineBuffer Is Nothing)
                    'csvを","で区切って抽出
                    Dim csvLine As String() = lineBuffer.Split(","c)

                    ' A line whose first column is empty is skipped; lines beginning with ';' are
                    ' comments.
                    If csvLine(0).Length > 0 Then
                        Dim top As String = csvLine(0).Substring(0, 1)
                        ' CInt on the first column throws for non-numeric text such as "abc",
                        ' which ends the load; the culture is still restored in Finally.
                        If top <> ";" Then 'csvフォーマットのコメント時は参照しない

                            '切り出したデータよりFixedCalcSpcDataを生成する
                            Me.Add(CInt(csvLine(0))).StoreData(csvLine)
                        End If
                    End If
                    ' Reading the next line at the end of the loop lets the While test stop at end
                    ' of file, when ReadLine returns Nothing.
                    lineBuffer = sr.ReadLine
                End While
            End Using
        Finally
            'カルチャの設定を元に戻す
            System.Globalization.CultureInfo.CurrentCulture = currentCultureInfo
        End Try
    End Sub

End Class
