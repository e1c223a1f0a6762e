' Reads a language workbook into a resx file. GanerateResource builds settings for three fixed
' sheets, and loadExcel walks each sheet to fill a dictionary of ID/text pairs grouped by each
' row's 区分 cell. GanerateResource then writes every pair into Resouce.resx in the given folder. A
' failed resx write returns an empty string, while any failure while reading the workbook
' propagates to the caller.
Imports System.Resources
Imports Belnedex.ExBook.EC
Imports Belnedex.ExBook.EC.ExBook

Public Class ExcelToResourceUtility
    Private excelFilePath As String = ""
    ''' <summary>
    ''' One sheet's layout: the header row number and the header texts to look up. Header texts must
    ''' match the trimmed header cells exactly.
    ''' </summary>
    Private Class ExcelColumnSettings
        Public Property SheetName As String
        Public Property StartLine As Integer
        Public Property ProjectName As String
        Public Property FormName As String
        Public Property ValueNames As String()
        Public Property ValuePrefix As String
    End Class

    Public Sub New(exFilePath As String)
        excelFilePath = exFilePath
    End Sub

    Public Function GanerateResource(forderPath As String, colummnName As String) As String
        Try

            ' Keys come from each row's 区分 cell and each list keeps row order. The resx is flat,
            ' so IDs from all three sheets share one name space in it.
            Dim resourceList As New Dictionary(Of String, List(Of KeyValuePair(Of String, String)))
            Dim columnSettingsList As New List(Of ExcelToResourceUtility.ExcelColumnSettings)
            Dim columnSettings As New ExcelToResourceUtility.ExcelColumnSettings
            columnSettings.SheetName = "1_画面系"
            columnSettings.StartLine = 15 '開始行
            columnSettings.ProjectName = "区分"
            columnSettings.FormName = "画面・帳票※"
            columnSettings.ValueNames = {colummnName}
            columnSettings.ValuePrefix = "F"
            columnSettingsList.Add(columnSettings)

            columnSettings = New ExcelToResourceUtility.ExcelColumnSettings
            columnSettings.SheetName = "2_メッセージ系"
            columnSettings.StartLine = 4 '開始行
            columnSettings.ProjectName = "区分"
            columnSettings.FormName = "画面・帳票※"
            columnSettings.ValuePrefix = "M"
            ' On the message sheet, Japanese text sits in two columns whose trimmed values are
            ' joined with no separator; for example, "A" and "B" give "AB".
            Dim ValueNames As New List(Of String)
            If colummnName = "日本語" Then
                ValueNames.Add(colummnName & "(1)")
                ValueNames.Add(colummnName & "(2)")
            Else
                ValueNames.Add(colummnName)
            End If
            columnSettings.ValueNames = ValueNames.ToArray
            columnSettingsList.Add(columnSettings)

            columnSettings = New ExcelToResourceUtility.ExcelColumnSettings
            columnSettings.SheetName = "3_その他クラスの定数・列挙型・変数等"
            columnSettings.StartLine = 2 '開始行
            columnSettings.ProjectName = "区分"
            columnSettings.FormName = "型区分"
            columnSettings.ValuePrefix = "O"
            columnSettings.ValueNames = {colummnName}
            columnSettingsList.Add(columnSettings)

            ' This call is outside the inner Try, so a missing sheet or column reaches the caller
            ' through the outer rethrow.
            loadExcel(forderPath, resourceList, columnSettingsList)

            Dim savePath As String = "Resouce.resx"
            'resx作成
            Try
                ' Using closes the writer, and the resx is written out at that close. An exception
                ' up to that point makes the method return an empty string, the failure signal the
                ' caller tests by length.
                Using res As New ResXResourceWriter(IO.Path.Combine(forderPath, savePath))
                    For Each key As String In resourceList.Keys
                        For Each resKv In resourceList(key)
                            res.AddResource(resKv.Key, resKv.Value)
                        Next
                    Next
                End Using
            Catch ex As Exception
                savePath = ""
            End Try
            Return savePath
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Sub loadExcel(forderPath As String, resourceList As Dictionary(Of String, List(Of KeyValuePair(Of String, String))), columnSettingsList As List(Of ExcelToResourceUtility.ExcelColumnSettings))
        Dim xb As New ExBook()
        '---------------
        'ファイル操作
        '---------------
        Try
            ' excelFilePath from the constructor is resolved against the folder passed in.
            Dim bookPath As String = IO.Path.Combine(forderPath, excelFilePath)

            xb.Open(bookPath)

            For Each columnSettings As ExcelToResourceUtility.ExcelColumnSettings In columnSettingsList
                Dim exSheet As ExSheet = xb.Sheets(columnSettings.SheetName)

                ' StartLine minus one is the header row index, and data begins on the next row;
                ' for example, StartLine 15 reads headers at 14 and data from 15.
                Dim defineRow As Integer = columnSettings.StartLine - 1
                Dim colDic As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
                ' Maps each non-blank header text to its column, with both bounds inclusive. A
                ' header text repeated in the row makes Add throw.
                For cnt As Integer = 0 To exSheet.PageCols
                    Dim value As String = exSheet.Cell(defineRow, cnt).Value.ToString.Trim

                    If Not String.IsNullOrEmpty(value) Then
                        colDic.Add(value, cnt)
                    End If
                Next
                ' Rows with a blank ID are skipped, but the ID and 区分 lookups run first on every
                ' row, so both columns must exist.
                For cntRow As Integer = defineRow + 1 To exSheet.PageRows
                    Dim rowId As String = exSheet.Cell(cntRow, colDic("ID")).Value.ToString.Trim
                    Dim project As String = exSheet.Cell(cntRow, colDic(columnSettings.ProjectName)).Value.ToString.Trim
                    If Not (String.IsNullOrEmpty(rowId)) Then
                        If Not (resourceList.Keys.Contains(project)) Then
                            resourceList.Add(project, New List(Of KeyValuePair(Of String, String)))
                        End If
                        ' Both flags are reassigned for each value name, so after the loop they
                        ' reflect only the last name in the list.
                        Dim is_Japanese As Boolean = False
                        Dim is_Chinese As Boolean = False
                        ' 取得データ
                        Dim getData As String = String.Empty

                        For Each item As String In columnSettings.ValueNames
                            Dim value As String

                            ' 言語を取得
                            value = exSheet.Cell(cntRow, colDic(item)).Value.ToString.Trim
                            If Not (String.IsNullOrEmpty(value)) Then
                                getData += value
                            End If

                            ' 日本語フラグ
                            is_Japanese = (item = "日本語")
                            ' 中国語フラグ
                            is_Chinese = (item = "中国語")

                        Next

                        ' 日本語列、中国語列も設定がない場合は、英語を指定する
                        If String.IsNullOrWhiteSpace(getData) AndAlso Not is_Japanese AndAlso Not is_Chinese Then
                            ' 英語の内容を取得
                            getData = exSheet.Cell(cntRow, colDic("英語")).Value.ToString.Trim
                        End If

                        ' The text may still be empty, for example when the English cell is blank
                        ' too; the ID is kept with an empty value rather than dropped.
                        resourceList(project).Add(New KeyValuePair(Of String, String)(rowId, getData))
                    End If
                Next

            Next

        Finally
            ' Runs on success and on failure, so the workbook is closed before any error leaves
            ' this method.
            xb.Close()
            xb = Nothing
        End Try
    End Sub

End Class
