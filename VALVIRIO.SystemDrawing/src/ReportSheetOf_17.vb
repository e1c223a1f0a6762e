''' <summary>
''' Produces a one-page report sheet, inserted after template sheet 17 and named after its trimmed
''' index text. Updating it only switches to output mode and writes the footer.
''' </summary>
Public Class ReportSheetOf_17
    Inherits ReportSheet

#Region "Constructor"

    Public Sub New(ByVal document As Model.Document, ByVal pageNumber As Belnedex.ExBook.EC.PageNumber)
        MyBase.New(document, pageNumber)

        Me.IndexName = Me.GetString("D0053F0019").Trim
        Me.BaseSheetName = Me.GetSheetName(17)

        Me.InsertAfterSheetName = Me.BaseSheetName
        ' The output sheet is named after IndexName.
        Me._sheetName = Me.IndexName

    End Sub

#End Region

#Region "Method"

    ''' <summary>ReportSheet独自のシートを更新する</summary>
    ''' <param name="exSheet"> 設定するExシートオブジェクト </param>
    ''' <returns>True:正常 / False:異常</returns>
    Public Overrides Function UpdateSheet(ByVal exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean

        ' Output mode is set before SetFooter writes to the sheet.
        Me.Mode = Modes.Output

        '-- フッダー部情報設定する
        Me.SetFooter(exSheet)

        ' Always reports success.
        Return True

    End Function

    ''' <summary>シート数を返す</summary>
    ''' <param name="exSheet">設定するExシートオブジェクト</param>
    ''' <param name="isReacquire"> true:再取得 / false:取得済値使用</param>
    ''' <returns>シート数</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetPageCnt(ByVal exSheet As Belnedex.ExBook.EC.ExSheet, Optional isReacquire As Boolean = False) As Integer

        ' The count is fixed at 1 whatever isReacquire is, and it is cached in PrePageCnt.
        Me.PrePageCnt = 1
        Return Me.PrePageCnt

    End Function

#End Region

#Region "Private member"

    Private Enum Ckey As Integer
        BuildingName = 1
    End Enum

#End Region

End Class
