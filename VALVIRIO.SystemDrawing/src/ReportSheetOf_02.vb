' Fills the second report sheet with client, project, quotation, site, preparer and comment
' details from the document properties, and with label text from string resources. The constructor
' names the output sheet with the same resource string it stores as IndexName. UpdateSheet writes
' the titles first, then initializes the sheet with 62 rows per page and 5 header rows, then
' writes the data cells keyed by Ckey. GetPageCnt always returns one page.
Imports Belnedex.ExBook.EC

Public Class ReportSheetOf_02
	Inherits ReportSheet

	''' <summary>
	''' UpdateSheet passes 62 and 5 as literals rather than these constants, so changing only these
	''' values does not change the sheet layout.
	''' </summary>
	Private Const _PageRowCnt As Integer = 62
	Private Const _HeadRowCnt As Integer = 5
	Public Sub New(document As VALVIRIO.SystemDrawing.Model.Document, pageNumber As PageNumber)
		MyBase.New(document, pageNumber)
		' IndexName is set first because _sheetName copies it below.
		Me.IndexName = GetString("D0053F0004").Trim
		' The sheet name for index 2 serves as both the base sheet and the insertion point.
		Me.BaseSheetName = Me.GetSheetName(2)
		Me.InsertAfterSheetName = Me.BaseSheetName
		Me._sheetName =Me.IndexName
	End Sub

	Public Overrides Function UpdateSheet(ByVal exSheet As ExSheet) As Boolean
		Me.Mode = Modes.Output
		Me.setSheetTitle(exSheet)
		' The last argument is False here, where ReportSheetOf_01 passes True.
		Me.InitializeSheet(exSheet,62,5, False)

		With exSheet
			.SetValue(Ckey.ClientName, Me._document.Properties.CustomerName.Trim)

			.SetValue(Ckey.ClientContact, Me._document.Properties.ClientContact.Trim)
			.SetValue(Ckey.ClientTel, Me._document.Properties.ClientTelNumber.Trim)
			.SetValue(Ckey.ClientEmail, Me._document.Properties.ClientEmail.Trim)
			.SetValue(Ckey.ClientAddress1, Me._document.Properties.ClientAddress1.Trim)
			.SetValue(Ckey.ClientAddress2, Me._document.Properties.ClientAddress2.Trim)
			.SetValue(Ckey.ClientAddress3, Me._document.Properties.ClientAddress3.Trim)

			' クライアントAdress4
			.SetValue(Ckey.ClientAddress4, Me._document.Properties.ClientTownCity.Trim)

			.SetValue(Ckey.ProjectName, Me._document.Properties.SubjectName.Trim)

			' QuoteNumber and Revision are converted with ToString instead of being trimmed.
			.SetValue(Ckey.QuoteNo, Me._document.Properties.QuotationData.QuoteNumber.ToString)

			' 新Version AP 063
			If Not Me._document.Properties.QuotationData.QuoteReference Is Nothing Then
				.SetValue(Ckey.QuoteRef, Me._document.Properties.QuotationData.QuoteReference.Trim)
			End If

			.SetValue(Ckey.Revision, Me._document.Properties.QuotationData.Revision.ToString)
			.SetValue(Ckey.SiteName, Me._document.Properties.SiteName.Trim)
			.SetValue(Ckey.SiteContact, Me._document.Properties.SiteContact.Trim)
			.SetValue(Ckey.SiteTel, Me._document.Properties.SiteTelNumber.Trim)
			.SetValue(Ckey.SiteEmail, Me._document.Properties.SiteEmail.Trim)
			.SetValue(Ckey.SiteAddress1, Me._document.Properties.SiteAddress1.Trim)
			.SetValue(Ckey.SiteAddress2, Me._document.Properties.SiteAddress2.Trim)
			.SetValue(Ckey.SiteAddress3, Me._document.Properties.SiteAddress3.Trim)

			'新Version AP 073
			.SetValue(Ckey.SiteAddress4, Me._document.Properties.SiteTownCity.Trim)

			.SetValue(Ckey.PreparedBy, Me._document.Properties.PreparedByText.Trim)

			.SetValue(Ckey.ProjectRef, Me._document.Properties.ReferenceNo.Trim)

			'2016/12/20　テキストを追加ここから
			.SetValue(Ckey.ProjectRefText, Me._document.Properties.ReferenceText.Trim)
			'2016/12/20　テキストを追加ここまで

			.SetValue(Ckey.ProjectRevision, Me._document.Properties.RevisionText.Trim)
			'2016/12/08　コメントを追加ここから
			.SetValue(Ckey.Comment, Me._document.Properties.Comment)

			'2016/12/08　コメントを追加ここまで

		End With

		Return True
	End Function

	'タイトル設定
	Private Sub setSheetTitle(exSheet As ExSheet)

		With exSheet
			' Titles 013 to 015 and 033 to 035 use the same three resource strings, so the client
			' and site blocks share those labels. Titles 041 to 044 use the strings that
			' ReportSheetOf_01 puts in its titles 104 to 107.
			.SetValue(TitleCkey.Title001, GetString("D0092F0000"))
			.SetValue(TitleCkey.Title011, GetString("D0092F0001"))
			.SetValue(TitleCkey.Title012, GetString("D0092F0002"))
			.SetValue(TitleCkey.Title013, GetString("D0092F0003"))
			.SetValue(TitleCkey.Title014, GetString("D0092F0004"))
			.SetValue(TitleCkey.Title015, GetString("D0092F0005"))

			.SetValue(TitleCkey.Title021, GetString("D0092F0016"))
			.SetValue(TitleCkey.Title022, GetString("D0092F0006"))
			.SetValue(TitleCkey.Title023, GetString("D0092F0007"))
			.SetValue(TitleCkey.Title024, GetString("D0092F0008"))

			.SetValue(TitleCkey.Title031, GetString("D0092F0009"))
			.SetValue(TitleCkey.Title032, GetString("D0092F0010"))
			.SetValue(TitleCkey.Title033, GetString("D0092F0003"))
			.SetValue(TitleCkey.Title034, GetString("D0092F0004"))
			.SetValue(TitleCkey.Title035, GetString("D0092F0005"))

			.SetValue(TitleCkey.Title041, GetString("D0092F0011"))
			.SetValue(TitleCkey.Title042, GetString("D0092F0012"))
			.SetValue(TitleCkey.Title043, GetString("D0092F0013"))
			.SetValue(TitleCkey.Title044, GetString("D0092F0014"))

			.SetValue(TitleCkey.Title051, GetString("D0092F0015"))

			' The extra label at cell 10001 is written only in simple mode with Excel output; in
			' every other case that cell is left untouched.
			If VALVIRIO.SystemDrawing.Model.RootConstants.IsSimpleMode AndAlso ProcessingMode = OutputMode.Excel Then
				.SetValue(TitleCkey.Title10001, GetString("D0059F0022"))
			End If

		End With

	End Sub

	''' <summary>
	''' Data IDs fall in blocks starting at 101, 121, 141, 161 and 181. Title IDs are 1 to 51 and
	''' 10001, so the two enums never address the same cell.
	''' </summary>
	Private Enum Ckey
		ClientName = 101
		ClientContact = 102
		ClientTel = 103
		ClientEmail = 104
		ClientAddress1 = 105
		ClientAddress2 = 106
		ClientAddress3 = 107
		ClientAddress4 = 108
		ProjectName = 121
		QuoteNo = 122
		QuoteRef = 123
		Revision = 124
		SiteName = 141
		SiteContact = 142
		SiteTel = 143
		SiteEmail = 144
		SiteAddress1 = 145
		SiteAddress2 = 146
		SiteAddress3 = 147
		SiteAddress4 = 148
		PreparedBy = 161
		ProjectRef = 162
		ProjectRefText = 163
		ProjectRevision = 164
		Comment = 181
	End Enum

	Private Enum TitleCkey
		Title001 = 1
		Title011 = 11
		Title012 = 12
		Title013 = 13
		Title014 = 14
		Title015 = 15
		Title021 = 21
		Title022 = 22
		Title023 = 23
		Title024 = 24
		Title031 = 31
		Title032 = 32
		Title033 = 33
		Title034 = 34
		Title035 = 35
		Title041 = 41
		Title042 = 42
		Title043 = 43
		Title044 = 44
		Title051 = 51
		Title10001 = 10001
	End Enum

	''' <summary>
	''' One page is always reported, however many data cells were filled.
	''' </summary>
	Public Overrides Function GetPageCnt(exSheet As ExSheet, Optional isReacquire As Boolean = False) As Integer

		Me.PrePageCnt = 1
		Return Me.PrePageCnt
	End Function

End Class
