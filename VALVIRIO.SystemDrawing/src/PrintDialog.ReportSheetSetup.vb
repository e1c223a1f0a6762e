' Supplies the print dialog's per-report logic: a display name, a default checked state and the
' sheet objects to print for each report number. GetReportName and GetRptFixedValue depend only on
' the report number and the dialog's fields (_otherSystemName, _existsTs, _contentFlexAirStand,
' _isOutputInstDiag). SetRptSheets fills the Reports list of a ReportObject, building one sheet
' per tubing system for most per-system reports. If no sheet results, it clears FixedChecked.
' CheckVenilatorOut is the per-system filter used by the ventilator calculation reports.
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.ExBook.EC

Partial Public Class PrintDialog
	Inherits DialogBase
#Region "Member"
#End Region
#Region "Function"
	''' <summary>
	''' Maps a report number to its resource text through getString; any number not listed, such as
	''' Rpt24, Rpt30 or Rpt31, returns the empty string.
	''' </summary>
	Private Function GetReportName(ByVal rptNo As GlobalModule.ReportNo) As String
		Dim ret As String = ""

		Select Case rptNo
			Case GlobalModule.ReportNo.Rpt01
				ret = getString("D0053F0003")
			Case GlobalModule.ReportNo.Rpt02
				ret = getString("D0053F0004")
			Case GlobalModule.ReportNo.Rpt03
				ret = getString("D0053F0005")
			Case GlobalModule.ReportNo.Rpt04
				ret = getString("D0053F0006")
			Case GlobalModule.ReportNo.Rpt05
				ret = getString("D0053F0007")
			Case GlobalModule.ReportNo.Rpt06
				ret = getString("D0053F0008")
			Case GlobalModule.ReportNo.Rpt07
				ret = getString("D0053F0009")
			Case GlobalModule.ReportNo.Rpt08
				ret = getString("D0053F0010")
			Case GlobalModule.ReportNo.RptSPC01
				ret = getString("D0066F0000")
			Case GlobalModule.ReportNo.Rpt09
				ret = getString("D0053F0011")
			Case GlobalModule.ReportNo.Rpt10
				ret = getString("D0053F0012")
			Case GlobalModule.ReportNo.Rpt11
				ret = getString("D0053F0032")
			Case GlobalModule.ReportNo.Rpt12
				ret = getString("D0053F0015")
			Case GlobalModule.ReportNo.Rpt14
				ret = getString("D0053F0033")	'"リフリジェラント領分表"
			Case GlobalModule.ReportNo.Rpt15
				ret = getString("D0053F0020")
			Case GlobalModule.ReportNo.Rpt16
				ret = getString("D0053F0018")
			Case GlobalModule.ReportNo.Rpt17
				ret = getString("D0053F0019")
			Case GlobalModule.ReportNo.Rpt19
				ret = getString("D0053F0021")
			Case GlobalModule.ReportNo.Rpt20
				ret = getString("D0053F0022")
			Case GlobalModule.ReportNo.Rpt21
				ret = getString("D0053F0023")
			Case GlobalModule.ReportNo.Rpt22
				ret = getString("D0053F0024")
			Case GlobalModule.ReportNo.Rpt25	'計算書及び系統図表紙
				ret = getString("D0053F0042")
			Case GlobalModule.ReportNo.Rpt26
				' Prefixes the trimmed resource text with _otherSystemName and one space; if
				' _otherSystemName is empty, the result starts with that space.
				ret = _otherSystemName & " " & getString("D0059F0001").Trim		'その他(室外機-分岐など)系統図
			Case GlobalModule.ReportNo.Rpt27
				ret = _otherSystemName & " " & getString("D0059F0013").Trim		'その他(分岐-分岐間)系統図
			Case GlobalModule.ReportNo.Rpt29
				ret = getString("D0053F0044")
			Case GlobalModule.ReportNo.Rpt28
				ret = getString("D0053F0050")
			Case GlobalModule.ReportNo.Rpt32
				ret = getString("D0053F0053")		'配管系統計算書（換気扇）
			Case GlobalModule.ReportNo.Rpt33
				ret = getString("D0053F0054")		'配管系統計算書（調理用換気扇）
			Case GlobalModule.ReportNo.Rpt34
				ret = getString("D0053F0055")		'配管系統計算書（換気扇二分岐）
			Case GlobalModule.ReportNo.Rpt35
				ret = getString("D0053F0057")		'配管系統計算書（立上り４方分岐以降）
			Case GlobalModule.ReportNo.Rpt36
				ret = getString("D0053F0058")		'配管系統図（立上り4方分岐以降）
			Case GlobalModule.ReportNo.Rpt37
				ret = getString("D0053F0059")		'配管系統図（分岐１）（立上り4方分岐以降）
			Case GlobalModule.ReportNo.Rpt38
				ret = getString("D0013F0065")		'配管系統計算書（ユニットボックス）
			Case GlobalModule.ReportNo.Rpt39
				ret = getString("D0037F0031")		'配管系統計算書（中継）
			Case GlobalModule.ReportNo.Rpt40
				ret = getString("D0122F0000")		'配管系統計算書（熱交換器、ERVキット）
			Case GlobalModule.ReportNo.Rpt41
				ret = getString("D0104F0080")		'室内機リスト表
		End Select

		Return ret
	End Function

	''' <summary>
	''' Returns a nullable default checked state. Nothing means no forced state, False forces the
	''' report off because it has nothing to output, and True is returned only for Rpt04.
	''' </summary>
	Private Function GetRptFixedValue(ByVal rptNo As GlobalModule.ReportNo) As Boolean?
		Dim ret As Boolean? = Nothing
		Select Case rptNo
			Case GlobalModule.ReportNo.Rpt04
				ret = True	'内蔵配管付カタログより流用
			Case GlobalModule.ReportNo.Rpt05,
				 GlobalModule.ReportNo.Rpt16,
				 GlobalModule.ReportNo.Rpt17, GlobalModule.ReportNo.Rpt20	'室外機帳票

				' Compares the whole flag value with zero, so False is set only when no ExistsTS
				' flag is present at all. For example, with only CentralControl set, Rpt05 still
				' returns Nothing.
				If _existsTs = 0 Then	'出力対象の系統がない場合

					ret = False				'そのため室外機系はデフォルト:出力しない
				End If

			Case GlobalModule.ReportNo.Rpt06,
				 GlobalModule.ReportNo.Rpt08,
				 GlobalModule.ReportNo.Rpt09,
				 GlobalModule.ReportNo.Rpt10,
				 GlobalModule.ReportNo.Rpt12,
				 GlobalModule.ReportNo.Rpt21,
				 GlobalModule.ReportNo.Rpt22,
				 GlobalModule.ReportNo.Rpt28,
				 GlobalModule.ReportNo.Rpt32,
				 GlobalModule.ReportNo.Rpt33,
				 GlobalModule.ReportNo.Rpt34,
				 GlobalModule.ReportNo.Rpt36,
				 GlobalModule.ReportNo.Rpt37,
				 GlobalModule.ReportNo.Rpt39,
				 GlobalModule.ReportNo.Rpt40

				' Only the System flag counts here; a document that has only HeatExchange or SPC
				' still makes these reports False.
				If Not _existsTs.HasFlag(ExistsTS.System) Then

					ret = False
				End If
			Case GlobalModule.ReportNo.RptSPC01
				If Not _existsTs.HasFlag(ExistsTS.SPC) Then

					ret = False
				End If
			Case GlobalModule.ReportNo.Rpt07,
				GlobalModule.ReportNo.Rpt11,
				GlobalModule.ReportNo.Rpt14 '冷媒管径の３つの帳票

				' Any one of System, HeatExchange or ERVKit keeps these three reports at Nothing;
				' False needs all three flags to be absent.
				If Not _existsTs.HasFlag(ExistsTS.System) AndAlso
				   Not _existsTs.HasFlag(ExistsTS.HeatExchange) AndAlso
				   Not _existsTs.HasFlag(ExistsTS.ERVKit) Then

					ret = False
				End If
			Case GlobalModule.ReportNo.Rpt19
				If Not _existsTs.HasFlag(ExistsTS.CentralControl) Then '計算書に出力対象がないとき

					ret = False						'デフォルトでは非出力
				End If
			Case GlobalModule.ReportNo.Rpt26, GlobalModule.ReportNo.Rpt27
				' HeatExchange or ERVKit alone is enough; the System flag plays no part for Rpt26
				' and Rpt27.
				If Not _existsTs.HasFlag(ExistsTS.HeatExchange) AndAlso
				  Not _existsTs.HasFlag(ExistsTS.ERVKit) Then
					ret = False	'デフォルトは出力しない。
				End If
			Case GlobalModule.ReportNo.Rpt29
				If Not _existsTs.HasFlag(ExistsTS.IsometricView) Then
					ret = False
				End If
			Case GlobalModule.ReportNo.Rpt35
				' These two cases test dialog booleans instead of _existsTs flags.
				If Not _contentFlexAirStand Then '計算書に出力対象がないとき

					ret = False						'デフォルトでは非出力
				End If
			Case GlobalModule.ReportNo.Rpt38
				If Not _isOutputInstDiag Then

					ret = False
				End If
		End Select
		Return ret
	End Function

	''' <summary>
	''' Builds the sheet objects for one report and adds them to rpt.Reports. tsList is the set of
	''' tubing systems to print and may be Nothing for the per-system branches that check it.
	''' </summary>
	Private Sub SetRptSheets(ByRef rpt As ReportObject, ByVal tsList As List(Of TubingSystem))
		' The same PageNumber instance is handed to every sheet this call creates directly, so
		' those sheets share one page counter.
		Dim sheetNo As New PageNumber("", Nothing)		'リスト表でページ数を表示するため必要

		Select Case rpt.No
			Case GlobalModule.ReportNo.Rpt01		'SheetOf_01
				rpt.Reports.Add(New ReportSheetOf_01(_document, sheetNo))
			Case GlobalModule.ReportNo.Rpt02		'SheetOf_02
				rpt.Reports.Add(New ReportSheetOf_02(_document, sheetNo))
			Case GlobalModule.ReportNo.Rpt03		'SheetOf_03
				rpt.Reports.Add(New ReportSheetOf_03(_document, sheetNo))
			Case GlobalModule.ReportNo.Rpt04		'SheetOf_04
				rpt.Reports.Add(New ReportSheetOf_04(_root, _document, sheetNo))
			Case GlobalModule.ReportNo.Rpt05
				rpt.Reports.Add(New ReportSheetOf_05(_document, sheetNo))
			Case GlobalModule.ReportNo.Rpt06		'SheetOf_06
				rpt.Reports.Add(New ReportSheetOf_06(_document, sheetNo))
			Case GlobalModule.ReportNo.Rpt14		'SheetOf_14
				rpt.Reports.Add(New ReportSheetOf_14(_document, sheetNo))
			Case GlobalModule.ReportNo.Rpt15		'SheetOf_15
				rpt.Reports.Add(New ReportSheetOf_15(_document, sheetNo))
			Case GlobalModule.ReportNo.Rpt16		'SheetOf_16
				rpt.Reports.Add(New ReportSheetOf_16(_document, sheetNo))
			Case GlobalModule.ReportNo.Rpt17		'SheetOf_17
				rpt.Reports.Add(New ReportSheetOf_17(_document, sheetNo))
			Case GlobalModule.ReportNo.Rpt20		'SheetOf_20
				rpt.Reports.Add(New ReportSheetOf_20(_document, sheetNo))
			Case GlobalModule.ReportNo.Rpt21		'SheetOf_21
				rpt.Reports.Add(New ReportSheetOf_21(_document, sheetNo))
			Case GlobalModule.ReportNo.Rpt22
				rpt.Reports.Add(New ReportSheetOf_22(_document, sheetNo))
			Case GlobalModule.ReportNo.Rpt26
				' Only the first tubing system is used. Rpt26 sets IsMulti when it adds its sheet,
				' while Rpt27 leaves IsMulti unchanged.
				If Not tsList Is Nothing Then
					If tsList.Count > 0 Then
						rpt.IsMulti = True
						rpt.Reports.Add(New ReportSheetOf_26(_document, tsList(0), sheetNo))	   'SheetOf_26
					End If
				End If
			Case GlobalModule.ReportNo.Rpt27
				If Not tsList Is Nothing Then
					If tsList.Count > 0 Then
						rpt.Reports.Add(New ReportSheetOf_27(_document, tsList(0), sheetNo))	   'SheetOf_27
					End If
				End If
			Case GlobalModule.ReportNo.Rpt25
				' Sheet creation and the IsMulti setting for this report are left to
				' SetMulitSystemsSheets.
				SetMulitSystemsSheets(rpt)

			Case GlobalModule.ReportNo.Rpt19
				rpt.IsMulti = True
				' Adds one sheet per entry returned by GetControlSettings. IsMulti is set before
				' the loop, so it is True even when no entries come back.
				For Each ct As KeyValuePair(Of Integer, List(Of ReportAddressData)) In GetControlSettings()
					rpt.Reports.Add(New ReportSheetOf_19(_document, ct.Value, sheetNo))
				Next

			Case GlobalModule.ReportNo.Rpt29
				' Refresh runs before GetItems so the items reflect the current document. Only
				' items with IncludeInOutput become sheets, and IsMulti is set only once at least
				' one is added.
				If _document.IsometricDataCollection IsNot Nothing Then
					_document.IsometricDataCollection.Refresh()
					For Each ts As TubingSystem In tsList
						For Each item As IsometricData In _document.IsometricDataCollection.GetItems(ts)
							If item.IncludeInOutput Then
								rpt.IsMulti = True
								rpt.Reports.Add(New ReportSheetOf_29(item, _document, sheetNo))
							End If
						Next
					Next
				End If
			Case GlobalModule.ReportNo.Rpt38
				InitInstDiagSheets(rpt)
			Case GlobalModule.ReportNo.Rpt41
				rpt.Reports.Add(New ReportSheetOf_41(_document, sheetNo))
			Case Else
				' Per-system reports. IsMulti becomes True whenever tsList is not Nothing, even if
				' it is empty; the inner Select then adds sheets for each system in list order.
				If Not tsList Is Nothing Then
					rpt.IsMulti = True
					For Each ts In tsList
						Select Case rpt.No
							Case GlobalModule.ReportNo.Rpt07		'SheetOf_07
								rpt.Reports.Add(New ReportSheetOf_07(_document, ts, sheetNo))
							Case GlobalModule.ReportNo.Rpt08 'SheetOf_08
								rpt.Reports.Add(New ReportSheetOf_08(_document, ts, sheetNo))
							Case GlobalModule.ReportNo.RptSPC01 'SheetOf_SPC01
								' Adds two sheets per system, 23 then 24, so three systems give
								' six sheets in the order 23, 24, 23, 24, 23, 24.
								rpt.Reports.Add(New ReportSheetOf_23(_document, ts, sheetNo))
								rpt.Reports.Add(New ReportSheetOf_24(_document, ts, sheetNo))
							Case GlobalModule.ReportNo.Rpt09		'SheetOf_09
								rpt.Reports.Add(New ReportSheetOf_09(_document, ts, sheetNo))
							Case GlobalModule.ReportNo.Rpt10		'SheetOf_10
								rpt.Reports.Add(New ReportSheetOf_10(_document, ts, sheetNo))
							Case GlobalModule.ReportNo.Rpt28		'SheetOf_28
								rpt.Reports.Add(New ReportSheetOf_28(_document, ts, sheetNo))
							Case GlobalModule.ReportNo.Rpt35
								rpt.Reports.Add(New ReportSheetOf_35(_document, ts, sheetNo))
							Case GlobalModule.ReportNo.Rpt11		'SheetOf_11
								rpt.Reports.Add(New ReportSheetOf_11(_document, ts, sheetNo))
							Case GlobalModule.ReportNo.Rpt12		'SheetOf_12
								rpt.Reports.Add(New ReportSheetOf_12(_document, ts, sheetNo))
							Case GlobalModule.ReportNo.Rpt36
								rpt.Reports.Add(New ReportSheetOf_36(_document, ts, sheetNo))
							Case GlobalModule.ReportNo.Rpt37
								rpt.Reports.Add(New ReportSheetOf_37(_document, ts, sheetNo))
							Case GlobalModule.ReportNo.Rpt39
								rpt.Reports.Add(New ReportSheetOf_39(_document, ts, sheetNo))
							Case GlobalModule.ReportNo.Rpt40
								rpt.Reports.Add(New ReportSheetOf_40(_document, ts, sheetNo))
							Case GlobalModule.ReportNo.Rpt32
								' Each ventilator report adds a sheet for a system only when
								' CheckVenilatorOut returns True for it.
								If CheckVenilatorOut(ts) Then
									rpt.Reports.Add(New ReportSheetOf_32(_document, ts, sheetNo))
								End If
							Case GlobalModule.ReportNo.Rpt33
								If CheckVenilatorOut(ts) Then
									rpt.Reports.Add(New ReportSheetOf_33(_document, ts, sheetNo))
								End If
							Case GlobalModule.ReportNo.Rpt34
								If CheckVenilatorOut(ts) Then
									rpt.Reports.Add(New ReportSheetOf_34(_document, ts, sheetNo))
								End If
							' These report numbers add nothing in this branch; if one reaches
							' here, Reports stays empty and the check below turns the report off.
							Case GlobalModule.ReportNo.Rpt24

							Case GlobalModule.ReportNo.Rpt25,
								 GlobalModule.ReportNo.Rpt26,
								 GlobalModule.ReportNo.Rpt27,
								 GlobalModule.ReportNo.Rpt29,
								 GlobalModule.ReportNo.Rpt30,
								 GlobalModule.ReportNo.Rpt31,
								 GlobalModule.ReportNo.Rpt38
								'追加時要留意

						End Select
					Next
				End If
		End Select

		' Overrides any earlier default: an empty sheet list always ends with FixedChecked False.
		' For example, Rpt32 with two systems whose ventilators all have GroupControl 2 yields no
		' sheets and is switched off.
		If rpt.Reports.Count <= 0 Then '無いときは印刷不可にする
			rpt.FixedChecked = False
		End If

	End Sub
	'**************************************************************************************
	'	処理概要	換気扇でドレパンの場合、非選択にする
	'--------------------------------------------------------------------------------------
	Private Function CheckVenilatorOut(ByVal ts As TubingSystem) As Boolean
		' Defaults to True, so a system whose Text is neither literal, or whose collection is
		' empty, still prints.
		Dim retValue As Boolean = True
		Select Case ts.Text
			Case "Ventilators"
				With ts
					If .Ventilators.Any Then
						' True when at least one ventilator has a GroupControl other than 2. For
						' example, three ventilators with GroupControl 2, 2 and 1 give True, while
						' 2, 2 and 2 give False.
						retValue = .Ventilators.Where(Function(item) item.GroupControl <> 2).Any
					End If
				End With
			Case "ERV"
				With ts
					If .ERVKits.Any Then
						' Applies the same GroupControl rule to the ERV kits of systems whose Text
						' is "ERV".
						retValue = .ERVKits.Where(Function(item) item.GroupControl <> 2).Any
					End If
				End With
		End Select
		Return retValue
	End Function
#End Region
End Class
