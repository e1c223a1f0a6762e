' Fills the first report sheet of an Excel workbook with project header data. This covers title
' labels from string resources, and project, client, preparer, reference and revision fields from
' the document properties. It also adds the current date and an optional user logo. UpdateSheet
' writes the titles before InitializeSheet and the data after it, addressing cells by the integer
' values of two private enums. GetPageCnt always reports one page.
Imports Belnedex.ExBook.EC

Public Class ReportSheetOf_01
    Inherits ReportSheet

    ''' <summary>
    ''' Rows per page and header rows, passed to InitializeSheet in UpdateSheet.
    ''' </summary>
    Private Const _PageRowCnt As Integer = 62
    Private Const _HeadRowCnt As Integer = 5

#Region "Enum"

    ' ｾﾙID
    Private Enum Ckey
        ''' <summary>
        ''' Data cell IDs 1 to 9 stay clear of the title IDs 101 to 107, so no cell is written by
        ''' both enums.
        ''' </summary>
        ProjectName = 1
        CreatedDate = 2
        ClientName = 3
        UserLogoFrom = 4
        UserLogoTo = 5
        PreparedBy = 6
        ProjectRefNo = 7
        ProjectRefText = 8
        PrijectRevision = 9
    End Enum

    ' ｾﾙID(title)
    Private Enum TitleCkey
        Title101 = 101   'Project name	
        Title102 = 102   ' Prepared by
        Title103 = 103   ' Created date
        Title104 = 104   'Title Client details	
        Title105 = 105   'Client name
        Title106 = 106   'Project Ref. No.
        Title107 = 107   'Project Ref. Text
    End Enum

#End Region

    Public Sub New(ByVal document As VALVIRIO.SystemDrawing.Model.Document, ByVal pageNumber As PageNumber)
        MyBase.New(document, pageNumber)
        ' The sheet name for index 1 is both the base sheet and the sheet after which output is
        ' inserted.
        Me.BaseSheetName = Me.GetSheetName(1)
        Me.InsertAfterSheetName = Me.BaseSheetName
        Me._sheetName = GetString("D0053F0003").Trim

    End Sub

    Public Overrides Function UpdateSheet(ByVal exSheet As ExSheet) As Boolean
        Me.Mode = Modes.Output
        Me.setSheetTitle(exSheet)

        Me.InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, True)

        exSheet.SetValue(Ckey.ProjectName, Me._document.Properties.SubjectName.Trim)

        With exSheet
            ' The date is the moment of output, not a stored document value, formatted with the
            ' current culture's short date pattern.
            .SetValue(Ckey.CreatedDate, DateTime.Now.ToShortDateString)
            .SetValue(Ckey.ClientName, Me._document.Properties.CustomerName.Trim)
            .SetValue(Ckey.PreparedBy, Me._document.Properties.PreparedByText.Trim)

            .SetValue(Ckey.ProjectRefNo, Me._document.Properties.ReferenceNo.Trim)

            .SetValue(Ckey.ProjectRefText, Me._document.Properties.ReferenceText.Trim)
            '2016/12/14 追加ここから
            .SetValue(Ckey.PrijectRevision, Me._document.Properties.RevisionText.Trim)
            '2016/12/14 追加ここまで

            .XlBook.Pos(.GetCol(Ckey.ProjectName) - 1, .GetRow(Ckey.ProjectName), .GetCol(Ckey.ClientName), .GetRow(Ckey.ClientName)).Attr.FontStyle = ExcelCreator6.xlFontStyle.fsNormal
        End With

        ' The logo is optional and is read only when the configured file exists. It is placed
        ' across the cells UserLogoFrom to UserLogoTo and then disposed, which releases the lock
        ' Image.FromFile holds on the file.
        If IO.File.Exists(_document.AppConfig.UserLogoPath) Then
            Dim img As Image = System.Drawing.Image.FromFile(_document.AppConfig.UserLogoPath)
            Me.SetImage(exSheet, Ckey.UserLogoFrom, Ckey.UserLogoTo, 0, img, True, 0, 0, 0, 0)
            img.Dispose()
            img = Nothing
        End If
        Return True
    End Function

    Public Overrides Function GetPageCnt(exSheet As ExSheet, Optional isReacquire As Boolean = False) As Integer

        ' The count is fixed at one whatever the sheet holds; PrePageCnt keeps it as well as
        ' returning it.
        Me.PrePageCnt = 1
        Return Me.PrePageCnt
    End Function

    'タイトル設定
    Private Sub setSheetTitle(exSheet As ExSheet)
        exSheet.SetValue(TitleCkey.Title101, GetString("D0091F0000"))
        exSheet.SetValue(TitleCkey.Title102, GetString("D0091F0001"))
        exSheet.SetValue(TitleCkey.Title103, GetString("D0091F0002"))
        exSheet.SetValue(TitleCkey.Title104, GetString("D0092F0011"))
        exSheet.SetValue(TitleCkey.Title105, GetString("D0092F0012"))
        exSheet.SetValue(TitleCkey.Title106, GetString("D0092F0013"))
        exSheet.SetValue(TitleCkey.Title107, GetString("D0092F0014"))

    End Sub

End Class
