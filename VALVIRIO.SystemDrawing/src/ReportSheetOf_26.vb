' Builds two Excel report sheets for one tubing system whose Text is "Ventilators" or "ERV".
' ReportSheetOf_27 fills a one-page schedule: it writes localized labels and the footer, rewrites
' the airflow header unit, then clones a template row once per ventilator or ERV kit, fills it,
' and deletes the spare copy left below the last filled row. ReportSheetOf_26 first gathers every
' ERV kit and ventilator into an OutputValues snapshot. It then lays out the rows through the base
' class's InitializeSheet, GetDetailOffsets and FinalizeSheet. It can run that same pass in
' PageCnt mode just to count pages, caching the result in PrePageCnt. Both classes address cells
' through private numeric enum keys.
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model

Public Class ReportSheetOf_27 : Inherits ReportSheet
	''' <summary>
	''' Adds ts to _tsList and derives the sheet names. The prefix defaults to the trimmed
	''' DisplayText of TubingSystem and is replaced by a localized label only when ts.Text equals
	''' "Ventilators" or "ERV".
	''' </summary>
	Public Sub New(document As Document, ts As TubingSystem, pageNumber As PageNumber)
		MyBase.New(document, pageNumber)

		'シート名 
		_tsList.Add(ts)

		' Both names come from GetSheetName(28), so the generated sheet is based on that sheet and
		' inserted right after it.
		BaseSheetName = GetSheetName(28)
		InsertAfterSheetName = BaseSheetName

		Dim indexText = TubingSystem.DisplayText.Trim

		Select Case ts.Text
			Case "Ventilators"
				indexText = GetString("D0059F0014")
			Case "ERV"
				indexText = GetString("D0001F0494")
		End Select

		' IndexName joins prefix and suffix with a space and _sheetName with an underscore; e.g.
		' prefix "P" and suffix "S" give "P S" and "P_S". Each part is trimmed so stray spaces in
		' the resources do not double up.
		IndexName = indexText.Trim + " " + GetString("D0059F0013").Trim
		_sheetName = indexText.Trim + "_" + GetString("D0059F0013").Trim
	End Sub

	''' <summary>
	''' Always returns True. A TubingSystem.Text other than the two handled values leaves only the
	''' title, footer and header unit written.
	''' </summary>
	Public Overrides Function UpdateSheet(exSheet As ExSheet) As Boolean
		Mode = Modes.Output
		setSheetTitle(exSheet)
		SetFooter(exSheet)

		' Row offset -1 reads the cell one row above the first Designairflow data cell. The
		' literal "[cfm]" there is swapped for the document's airflow unit, e.g. with unit text
		' "L/s", "Airflow [cfm]" becomes "Airflow [L/s]". A header without "[cfm]" is written back
		' unchanged.
		Dim editionNoText = exSheet.GetValue(Ckey.Designairflow, -1, 0).ToString()
		editionNoText = editionNoText.Replace("[cfm]", String.Format("[{0}]", _document.UnitSetting.GetUnitText(PhysicalUnitType.AirVolumePerTime, False)))
		exSheet.SetValue(Ckey.Designairflow, -1, 0, editionNoText)

		Select Case TubingSystem.Text
			Case "Ventilators"
				UpdateVentilatorSheet(exSheet)
			Case "ERV"
				UpdateERVSheet(exSheet)
		End Select

		Return True

	End Function

	''' <summary>
	''' Fills one row per ventilator while keeping a spare template row below the row being filled:
	''' each pass copies row baseRowNo+ventilatorCNT to the next row, then writes into the original.
	''' With two ventilators, pass 0 copies base to base+1 and fills base, pass 1 copies base+1 to
	''' base+2 and fills base+1, and the final DeleteRow removes base+2. With none, the template row
	''' at base itself is deleted.
	''' </summary>
	Private Sub UpdateVentilatorSheet(exSheet As ExSheet)
		Dim ventilatorCNT As Integer = 0
		Dim no As Integer = 1

		With exSheet
			Dim baseRowNo = .GetRow(Ckey.No)
			Dim baseline = 1
			'Title
			.SetValue(Ckey.Title, 0, 0, GetString("D0059F0014").Trim)


			' If checkTS fails or Ventilators is Nothing, no row is filled, but the heater columns
			' and the template row are still removed below.
			If checkTS(TubingSystem, True) AndAlso TubingSystem.Ventilators IsNot Nothing Then
				For Each ventilator In TubingSystem.Ventilators
					.CopyRow(baseRowNo + ventilatorCNT, baseline, baseRowNo + ventilatorCNT + 1, True)

					' no always equals ventilatorCNT + 1, giving 1-based numbering, while
					' ventilatorCNT is the row offset from the No cell.
					.SetValue(Ckey.No, ventilatorCNT, 0, no)
					.SetValue(Ckey.Type, ventilatorCNT, 0, ventilator.MasterDivision.TypeName)
					.SetValue(Ckey.ModelName, ventilatorCNT, 0, ventilator.Master.ModelName)
					.SetValue(Ckey.Name, ventilatorCNT, 0, ventilator.UnitName)

					' The fan speed label stays empty without a Master; otherwise FixedDatas maps
					' the speed against the master's FanSpeeds to a resource ID that GetString
					' resolves.
					Dim fanSpeed = String.Empty
					Dim master = ventilator.Master
					If master IsNot Nothing Then
						fanSpeed = GetString(FixedDatas.GetFanSpdNameID(ventilator.FanSpeed, master.FanSpeeds))
					End If
					.SetValue(Ckey.FanSpeed, ventilatorCNT, 0, fanSpeed)

					' Room cells are written only when a room is assigned, and Floor only when
					' that room has a floor; otherwise those cells are left unwritten.
					If ventilator.Room IsNot Nothing Then
						If ventilator.Room.Floor IsNot Nothing Then
							.SetValue(Ckey.Floor, ventilatorCNT, 0, ventilator.Room.Floor.FloorName)
						End If
						.SetValue(Ckey.Room, ventilatorCNT, 0, ventilator.Room.RoomName)
						.SetValue(Ckey.Area, ventilatorCNT, 0, ventilator.Room.Area)
						.SetValue(Ckey.Volume, ventilatorCNT, 0, ventilator.Room.Volume)
					End If

					' The document-wide Cycle selects the electrical text and the MOCP and MCA
					' values, so every row follows the same setting.
					Dim _cycle = _document.Properties.Cycle
					'2020.12.04 変更　20201204凡例_仕様変更.xlsx
					Dim vPhiHz = ventilator.MasterDivision.ErectricalTextReport(_cycle)
					.SetValue(Ckey.VPhiHz, ventilatorCNT, 0, vPhiHz)
					'----------------
					.SetValue(Ckey.TotalMOCP, ventilatorCNT, 0, ventilator.Master.GetMOCPValue(_document.Properties.Cycle))
					.SetValue(Ckey.TotalMCA, ventilatorCNT, 0, ventilator.Master.GetMCAValue(_document.Properties.Cycle))

					' Protection device and cable sizes come from the tubing system, not the
					' ventilator, so every row shows the same values.
					.SetValue(Ckey.ProtectionDevicesize, ventilatorCNT, 0, TubingSystem.IndoorUnits_ProtectionDevicesSize)
					.SetValue(Ckey.ElectricalCablesize, ventilatorCNT, 0, TubingSystem.IndoorUnits_Wirecablesize_AWG)

					' AirVolumeList is written as it stands, whereas the ERV sheet converts
					' AirVolume through the unit setting.
					Dim outputtext = ventilator.AirVolumeList
					.SetValue(Ckey.Designairflow, ventilatorCNT, 0, outputtext)
					.SetValue(Ckey.ESPSetting, ventilatorCNT, 0, "")

					' Up to five accessories are shown as "ModelNumber Name", one per column, and
					' accessories past the fifth are not shown. E.g. two accessories fill
					' Accessory1 and Accessory2 and leave the other three blank.
					Dim outputAccessory As String() = {"", "", "", "", ""}
					If ventilator.Accessories IsNot Nothing Then
						If ventilator.Accessories.Count >= 1 Then
							outputAccessory(0) = $"{ventilator.Accessories(0).ModelNumber} {ventilator.Accessories(0).Name}"
						End If
						If ventilator.Accessories.Count >= 2 Then
							outputAccessory(1) = $"{ventilator.Accessories(1).ModelNumber} {ventilator.Accessories(1).Name}"
						End If
						If ventilator.Accessories.Count >= 3 Then
							outputAccessory(2) = $"{ventilator.Accessories(2).ModelNumber} {ventilator.Accessories(2).Name}"
						End If
						If ventilator.Accessories.Count >= 4 Then
							outputAccessory(3) = $"{ventilator.Accessories(3).ModelNumber} {ventilator.Accessories(3).Name}"
						End If
						If ventilator.Accessories.Count >= 5 Then
							outputAccessory(4) = $"{ventilator.Accessories(4).ModelNumber} {ventilator.Accessories(4).Name}"
						End If
					End If
					.SetValue(Ckey.Accessory1, ventilatorCNT, 0, outputAccessory(0))
					.SetValue(Ckey.Accessory2, ventilatorCNT, 0, outputAccessory(1))
					.SetValue(Ckey.Accessory3, ventilatorCNT, 0, outputAccessory(2))
					.SetValue(Ckey.Accessory4, ventilatorCNT, 0, outputAccessory(3))
					.SetValue(Ckey.Accessory5, ventilatorCNT, 0, outputAccessory(4))

					.SetValue(Ckey.ApplicableNotes, ventilatorCNT, 0, "")

					ventilatorCNT += 1
					no += 1
				Next
			End If

			'Heaterを非表示 要件No 20190228_xls_IDU質量_投影面積データ入力依頼.xlsx
			Dim heaterYNColNo = .GetCol(Ckey.HeaterYN)
			' Removes every column from HeaterYN through ElectricHeat inclusive; e.g. HeaterYN in
			' column 20 and ElectricHeat in column 21 give a count of 2. The count is only
			' positive when ElectricHeat lies at or right of HeaterYN in the template.
			Dim electricHeatColNo = .GetCol(Ckey.ElectricHeat)
			Dim heaterColsCount = electricHeatColNo - heaterYNColNo + 1
			.DeleteColumn(heaterYNColNo, heaterColsCount)

			' Deletes the spare template copy left below the last filled row.
			.DeleteRow(baseRowNo + ventilatorCNT, baseline)
		End With

	End Sub

	''' <summary>
	''' Uses the same row-cloning scheme as UpdateVentilatorSheet, but for ERVKits. The heater
	''' columns are kept and filled, airflow is converted to display units, and the five accessory
	''' cells are always written blank.
	''' </summary>
	Private Sub UpdateERVSheet(exSheet As ExSheet)
		Dim ervKitCNT As Integer = 0
		Dim no As Integer = 1

		With exSheet
			Dim baseRowNo = .GetRow(Ckey.No)
			Dim baseline = 1
			'Title
			.SetValue(Ckey.Title, 0, 0, GetString("D0059F0015").Trim)

			If checkTS(TubingSystem, True) AndAlso TubingSystem.ERVKits IsNot Nothing Then
				For Each ervKit In TubingSystem.ERVKits
					.CopyRow(baseRowNo + ervKitCNT, baseline, baseRowNo + ervKitCNT + 1, True)

					.SetValue(Ckey.No, ervKitCNT, 0, no)
					.SetValue(Ckey.Type, ervKitCNT, 0, ervKit.MasterDivision.TypeName)
					.SetValue(Ckey.ModelName, ervKitCNT, 0, ervKit.Master.ModelName)
					.SetValue(Ckey.Name, ervKitCNT, 0, ervKit.UnitName)

					Dim fanSpeed = String.Empty
					Dim master = ervKit.Master
					If master IsNot Nothing Then
						fanSpeed = GetString(FixedDatas.GetFanSpdNameID(ervKit.FanSpeed, master.FanSpeeds))
					End If
					.SetValue(Ckey.FanSpeed, ervKitCNT, 0, fanSpeed)

					If ervKit.Room IsNot Nothing Then
						If ervKit.Room.Floor IsNot Nothing Then
							.SetValue(Ckey.Floor, ervKitCNT, 0, ervKit.Room.Floor.FloorName)
						End If
						.SetValue(Ckey.Room, ervKitCNT, 0, ervKit.Room.RoomName)
						.SetValue(Ckey.Area, ervKitCNT, 0, ervKit.Room.Area)
						.SetValue(Ckey.Volume, ervKitCNT, 0, ervKit.Room.Volume)
					End If

					Dim _cycle = _document.Properties.Cycle
					'2020.12.04 変更　20201204凡例_仕様変更.xlsx
					Dim vPhiHz = ervKit.MasterDivision.ErectricalTextReport(_cycle)
					.SetValue(Ckey.VPhiHz, ervKitCNT, 0, vPhiHz)
					'----------------
					.SetValue(Ckey.TotalMOCP, ervKitCNT, 0, ervKit.Master.GetMOCPValue(_document.Properties.Cycle))
					.SetValue(Ckey.TotalMCA, ervKitCNT, 0, ervKit.Master.GetMCAValue(_document.Properties.Cycle))

					.SetValue(Ckey.ProtectionDevicesize, ervKitCNT, 0, TubingSystem.IndoorUnits_ProtectionDevicesSize)
					.SetValue(Ckey.ElectricalCablesize, ervKitCNT, 0, TubingSystem.IndoorUnits_Wirecablesize_AWG)

					' Converts the kit's AirVolume from the base unit into the document's display
					' unit as text.
					Dim desigairflow = _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.AirVolumePerTime, ervKit.AirVolume, False, False)
					.SetValue(Ckey.Designairflow, ervKitCNT, 0, desigairflow)
					.SetValue(Ckey.ESPSetting, ervKitCNT, 0, "")

					' HeaterConnectable decides the Yes/No cell. Capacity is written only for
					' connectable kits and is blank otherwise.
					If ervKit.HeaterConnectable Then
						.SetValue(Ckey.HeaterYN, ervKitCNT, 0, "Yes")
						.SetValue(Ckey.ElectricHeat, ervKitCNT, 0, ervKit.HeaterCapacity)
					Else
						.SetValue(Ckey.HeaterYN, ervKitCNT, 0, "No")
						.SetValue(Ckey.ElectricHeat, ervKitCNT, 0, "")
					End If

					Dim outputAccessory As String() = {"", "", "", "", ""}
					.SetValue(Ckey.Accessory1, ervKitCNT, 0, outputAccessory(0))
					.SetValue(Ckey.Accessory2, ervKitCNT, 0, outputAccessory(1))
					.SetValue(Ckey.Accessory3, ervKitCNT, 0, outputAccessory(2))
					.SetValue(Ckey.Accessory4, ervKitCNT, 0, outputAccessory(3))
					.SetValue(Ckey.Accessory5, ervKitCNT, 0, outputAccessory(4))

					.SetValue(Ckey.ApplicableNotes, ervKitCNT, 0, "")

					ervKitCNT += 1
					no += 1
				Next
			End If

			' Removes the spare template copy; with zero kits this deletes the template row
			' itself.
			.DeleteRow(baseRowNo + ervKitCNT, baseline)

		End With

	End Sub
	''' <summary>
	''' Always reports one page and caches it in PrePageCnt; neither argument changes the result.
	''' </summary>
	Public Overrides Function GetPageCnt(exSheet As ExSheet, Optional isReacquire As Boolean = False) As Integer
		PrePageCnt = 1
		Return PrePageCnt
	End Function

#Region "Updateシート関連"
	''' <summary>
	''' Writes localized labels into the title cells. Title10001 gets its label only in simple mode
	''' with Excel output.
	''' </summary>
	Private Sub setSheetTitle(exSheet As ExSheet)
		exSheet.SetValue(TitleCkey.Title001, GetString("D0105F0000"))					'Company
		exSheet.SetValue(TitleCkey.Title002, GetString("D0019F0047"))					'ProjectNo
		exSheet.SetValue(TitleCkey.Title003, GetString("D0105F0001"))					'Location	
		exSheet.SetValue(TitleCkey.Title004, GetString("D0020F0044"))					'Drawing No.	
		exSheet.SetValue(TitleCkey.Title005, GetString("D0067F0006"))					'Branch	
		exSheet.SetValue(TitleCkey.Title006, GetString("D0014F0039"))					'Prepared By
		exSheet.SetValue(TitleCkey.Title007, GetString("D0097F0002"))					'Revision No.	
		exSheet.SetValue(TitleCkey.Title008, GetString("D0019F0021"))					'Project Name
		exSheet.SetValue(TitleCkey.Title009, GetString("D0020F0020"))					'Drawing Title
		exSheet.SetValue(TitleCkey.Title010, GetString("D0104F0012"))					'Date
		exSheet.SetValue(TitleCkey.Title011, GetString("D0104F0013"))					'Date Updated
		exSheet.SetValue(TitleCkey.Title012, GetString("D0004F0007"))					'Edition No	
		exSheet.SetValue(TitleCkey.Title013, GetString("D0004F0008"))					'Revised	
		exSheet.SetValue(TitleCkey.Title014, GetString("D0097F0028"))					'Drawn	
		exSheet.SetValue(TitleCkey.Title015, GetString("D0097F0029"))					'Checked
		exSheet.SetValue(TitleCkey.Title016, GetString("D0103F0022"))					'No	
		exSheet.SetValue(TitleCkey.Title017, GetString("D0104F0023"))					'Type of Unit
		exSheet.SetValue(TitleCkey.Title018, GetString("D0104F0024"))					'Unit name
		exSheet.SetValue(TitleCkey.Title019, GetString("D0103F0025"))					'Fan Speed	
		exSheet.SetValue(TitleCkey.Title020, GetString("D0103F0026"))					'Sound Pressure
		exSheet.SetValue(TitleCkey.Title021, GetString("D0104F0020"))					'Sound Power
		exSheet.SetValue(TitleCkey.Title022, GetString("D0104F0021"))					'Floor
		exSheet.SetValue(TitleCkey.Title023, GetString("D0105F0002"))					'Room	
		exSheet.SetValue(TitleCkey.Title024, GetString("D0105F0003"))					'Area	
		exSheet.SetValue(TitleCkey.Title025, GetString("D0103F0027"))					'Volume (m³)	
		exSheet.SetValue(TitleCkey.Title026, GetString("D0103F0028"))					'V-Φ-Hz
		exSheet.SetValue(TitleCkey.Title027, GetString("D0103F0029"))					'Total MOCP (A)
		exSheet.SetValue(TitleCkey.Title028, GetString("D0103F0030"))					'Total MCA (A)
		exSheet.SetValue(TitleCkey.Title029, GetString("D0103F0031"))					'Protection Devices size
		exSheet.SetValue(TitleCkey.Title030, GetString("D0104F0022"))					'Canbling size (AWG)
		If RootConstants.IsSimpleMode AndAlso ProcessingMode = OutputMode.Excel Then
			exSheet.SetValue(TitleCkey.Title10001, GetString("D0059F0022"))
		End If

	End Sub
	''' <summary>
	''' Title001 starts at 1 and the rest follow consecutively up to Title030 = 30; Title10001 is
	''' fixed at 10001.
	''' </summary>
	Private Enum TitleCkey
		Title001 = 1			'Company	
		Title002
		Title003
		Title004
		Title005
		Title006
		Title007
		Title008
		Title009
		Title010

		Title011				'Date	
		Title012				'Edition No.	
		Title013				'Revised	
		Title014				'Drawn	
		Title015				'Checked	
		Title016				'No	
		Title017				'Type of Unit	
		Title018				'Unit name	
		Title019				'Fan Speed	
		Title020				'Sound Pressure		
		Title021				'Sound Power		
		Title022				'Floor	
		Title023				'Room	
		Title024				'Area	
		Title025				'Volume (m³)	
		Title026				'V-Φ-Hz	
		Title027				'Total MOCP (A)	
		Title028				'Total MCA (A)	
		Title029				'Protection Devices size	
		Title030				'Canbling size (AWG)	

		Title10001 = 10001		'TitleTextCENTA
	End Enum

	Private Enum Ckey

		''' <summary>
		''' Title is 100 and each later member counts up by one, so No is 101 and ApplicableNotes is
		''' 126. GetRow, GetCol, GetValue and SetValue locate cells by these values.
		''' </summary>
		Title = 100	'タイトル
		No				'No	
		Type					'Type of Unit	
		ModelName				'Model Name	
		Name					'Unit name	
		FanSpeed				'Fan Speed	
		SoundPressure			'Sound Pressure		
		SoundPower				'Sound Power		
		Floor					'Floor	
		Room					'Room	
		Area					'Area	
		Volume					'Volume (m³)	
		VPhiHz					'V-Φ-Hz	
		TotalMOCP				'Total MOCP (A)	
		TotalMCA				'Total MCA (A)	
		ProtectionDevicesize	'Protection Devices size
		ElectricalCablesize	   'Electrical Cable size (AWG)
		Designairflow		   'Design airflow (cfm)
		ESPSetting			   'ESP Setting
		HeaterYN			   'Heater
		ElectricHeat		   'Electric Heat Capacity (kW)
		Accessory1			  'Accessory1
		Accessory2			  'Accessory2
		Accessory3			  'Accessory3
		Accessory4			  'Accessory4
		Accessory5			  'Accessory5
		ApplicableNotes		  'Applicable Notes

	End Enum


#End Region

End Class
''' <summary>
''' _PageRowCnt and _HeadRowCnt are the two counts passed to InitializeSheet for this sheet's
''' layout.
''' </summary>
Public Class ReportSheetOf_26 : Inherits ReportSheet

	''' <summary>
	''' Rebuilt by getValues on every updateExcelSheet call, so output and page counting each read a
	''' fresh snapshot.
	''' </summary>
	Private _values As OutputValues
	Private Const _PageRowCnt As Integer = 62
	Private Const _HeadRowCnt As Integer = 5

	''' <summary>
	''' Based on GetSheetName(27) and inserted after GetSheetName(14). IndexName is the system's
	''' display text alone. SubIndexName and _sheetName use the Ventilators/ERV label when ts.Text
	''' matches, joined with a space and an underscore respectively.
	''' </summary>
	Public Sub New(document As Document, ts As TubingSystem, pageNumber As PageNumber)
		MyBase.New(document, pageNumber)

		'シート名 
		_tsList.Add(ts)

		BaseSheetName = GetSheetName(27)
		InsertAfterSheetName = GetSheetName(14)

		Dim indexText = TubingSystem.DisplayText.Trim

		Select Case ts.Text
			Case "Ventilators"
				indexText = GetString("D0059F0014")
			Case "ERV"
				indexText = GetString("D0001F0494")
		End Select

		IndexName = TubingSystem.DisplayText.Trim
		SubIndexName = indexText.Trim + " " + GetString("D0059F0001").Trim
		_sheetName = indexText.Trim + "_" + GetString("D0059F0001").Trim
	End Sub

	Public Overrides Function UpdateSheet(exSheet As ExSheet) As Boolean
		Mode = Modes.Output
		Return updateExcelSheet(exSheet)
	End Function

	''' <summary>
	''' PrePageCnt = -1 marks an uncounted sheet. A count comes from running updateExcelSheet in
	''' PageCnt mode, which skips the data cells, and returning PageCnt. Later calls reuse the cache
	''' unless isReacquire is True. A failed run resets it to -1 and returns 0, so the next call
	''' retries.
	''' </summary>
	Public Overrides Function GetPageCnt(exSheet As ExSheet, Optional isReacquire As Boolean = False) As Integer
		If isReacquire OrElse PrePageCnt = -1 Then
			Mode = Modes.PageCnt
			If updateExcelSheet(exSheet) Then
				PrePageCnt = PageCnt
				Return PrePageCnt
			Else
				PrePageCnt = -1
				Return 0
			End If
		Else
			Return PrePageCnt
		End If
	End Function

	''' <summary>
	''' Returns False, leaving the sheet untouched, when checkTS rejects the system. Otherwise the
	''' steps keep a fixed order: values are gathered, labels written, the sheet initialized, rows
	''' and out-of-spec images placed, then FinalizeSheet closes the pass.
	''' </summary>
	Private Function updateExcelSheet(exSheet As ExSheet) As Boolean
		If Not checkTS(TubingSystem, True) Then Return False

		getValues()
		setSheetTitle(exSheet)

		InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)

		If Mode = Modes.Output Then
			exSheet.SetValue(Ckey.Title, _values.Title)
			exSheet.SetValue(Ckey.System, _values.SystemName)
			exSheet.SetValue(Ckey.UnitTitle, _values.UnitTitle)

			' This is the same header rewrite as ReportSheetOf_27 but with parentheses: "(cfm)"
			' becomes "(L/s)" when the unit text is "L/s".
			Dim editionNoText = exSheet.GetValue(Ckey.UnitsAirVolume, -1, 0).ToString()
			editionNoText = editionNoText.Replace("(cfm)", String.Format("({0})", _document.UnitSetting.GetUnitText(PhysicalUnitType.AirVolumePerTime, False)))
			exSheet.SetValue(Ckey.UnitsAirVolume, -1, 0, editionNoText)

		End If

		updateUnits(exSheet)
		setOutOfSpec(exSheet)

		FinalizeSheet(exSheet)

		Return True
	End Function


	''' <summary>
	''' GetDetailOffsets is called in both modes, so the page-count pass goes through the same
	''' layout step. Only Output mode writes the five cells per unit, at the offset returned for its
	''' index. UnitList keys run 0 to n-1 from getValues.
	''' </summary>
	Private Sub updateUnits(exSheet As ExSheet)
		Dim offsets = GetDetailOffsets(exSheet, _values.UnitList.Count, 1, 3, Ckey.UnitsModelName, 2)
		If Mode = Modes.Output Then
			Dim index = 0
			For Each _unit In _values.UnitList.Values
				exSheet.SetValue(Ckey.UnitsModelName, offsets(index), 0, _unit.ModelName)
				exSheet.SetValue(Ckey.UnitsUnitNameAndRoom, offsets(index), 0, _unit.UnitNameAndRoom)
				exSheet.SetValue(Ckey.UnitsFloor, offsets(index), 0, _unit.UnitsFloor)
				exSheet.SetValue(Ckey.UnitsFanSpeed, offsets(index), 0, _unit.FanSpeed)
				exSheet.SetValue(Ckey.UnitsAirVolume, offsets(index), 0, _unit.AirVolume)
				index += 1
			Next
		End If
	End Sub

	''' <summary>
	''' Places the out-of-spec image once per page, eight rows below each page's top. With
	''' PageRowCnt 62 and three pages, the tops are 0, 62 and 124, giving image rows 8, 70 and 132.
	''' </summary>
	Private Sub setOutOfSpec(exSheet As ExSheet)
		If Mode <> Modes.Output OrElse Not _values.OutOfSpec Then Return

		Dim top = 0
		For page = 1 To PageCnt
			SetOutOfSpecImage(exSheet, top + 8, 1, 750, -1)
			top += PageRowCnt
		Next
	End Sub

#Region "Updateシート関連"
	''' <summary>
	''' Writes only six header labels plus the simple-mode Excel label, matching this class's
	''' TitleCkey values 11 to 16.
	''' </summary>
	Private Sub setSheetTitle(exSheet As ExSheet)
		exSheet.SetValue(TitleCkey.Title011, GetString("D0097F0012"))					'Edition Date	
		exSheet.SetValue(TitleCkey.Title012, GetString("D0097F0002"))					'Revision No.	
		exSheet.SetValue(TitleCkey.Title013, GetString("D0097F0015"))					'Installation Location	
		exSheet.SetValue(TitleCkey.Title014, GetString("D0004F0007"))					'Edition No	
		exSheet.SetValue(TitleCkey.Title015, GetString("D0020F0020"))					'Drawing Title	
		exSheet.SetValue(TitleCkey.Title016, GetString("D0098F0000"))					'Data Source	

		If RootConstants.IsSimpleMode AndAlso ProcessingMode = OutputMode.Excel Then
			exSheet.SetValue(TitleCkey.Title10001, GetString("D0059F0022"))
		End If
	End Sub
	
	
	''' <summary>
	''' ERV kits are added first and ventilators after them, each keyed by the running count. With
	''' two kits and one ventilator, the keys are 0 and 1 for the kits and 2 for the ventilator.
	''' Title and UnitTitle stay Nothing when Text is neither "Ventilators" nor "ERV".
	''' </summary>
	Private Sub getValues()
		_values = New OutputValues()

		With _values
			Select Case TubingSystem.Text
				Case "Ventilators"
					.Title = GetString("D0059F0014").Trim + " " + GetString("D0059F0001").Trim
					.UnitTitle = GetString("D0059F0014").Trim
				Case "ERV"
					.Title = GetString("D0001F0494").Trim + " " + GetString("D0059F0001").Trim
					.UnitTitle = GetString("D0059F0015").Trim
			End Select

			.SystemName = TubingSystem.DisplayText
			_values.OutOfSpec = TubingSystem.ErrorCheckClass.IsReportError

			.UnitList = New Dictionary(Of Integer, UnitListValue)

			If (TubingSystem.ERVKits IsNot Nothing) Then
				For Each _item In TubingSystem.ERVKits
					Dim _val As New UnitListValue

					_val.ModelName = _item.Master.ModelName

					' UnitNameAndRoom always holds a line break: the trimmed unit name (or empty)
					' on the first line and the room name on the second when a room is set. E.g. "
					' AHU-1 " and "Office" give "AHU-1", a line break, then "Office". UnitsFloor
					' is set only with a room.
					_val.UnitNameAndRoom = ""
					If Not String.IsNullOrWhiteSpace(_item.UnitName) Then
						_val.UnitNameAndRoom = _item.UnitName.Trim
					End If
					_val.UnitNameAndRoom += Environment.NewLine
					If _item.Room IsNot Nothing Then
						_val.UnitNameAndRoom += _item.RoomName
						_val.UnitsFloor = _item.FloorName
					End If

					Dim fanSpeed = String.Empty
					Dim master = _item.Master
					If master IsNot Nothing Then
						fanSpeed = GetString(FixedDatas.GetFanSpdNameID(_item.FanSpeed, master.FanSpeeds))
					End If
					_val.FanSpeed = fanSpeed

					_val.AirVolume = _document.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.AirVolumePerTime, _item.AirVolume, False, False)

					.UnitList.Add(.UnitList.Count, _val)
				Next
			End If

			' Ventilator entries are built like kit entries, but AirVolume is never set, so it
			' stays Nothing.
			If (TubingSystem.Ventilators IsNot Nothing) Then
				For Each _item In TubingSystem.Ventilators
					Dim _val = New UnitListValue()

					_val.ModelName = _item.Master.ModelName

					_val.UnitNameAndRoom = ""
					If Not String.IsNullOrWhiteSpace(_item.UnitName) Then
						_val.UnitNameAndRoom = _item.UnitName.Trim
					End If
					_val.UnitNameAndRoom += Environment.NewLine
					If _item.Room IsNot Nothing Then
						_val.UnitNameAndRoom += _item.RoomName
						_val.UnitsFloor = _item.FloorName
					End If

					Dim fanSpeed = String.Empty
					Dim master = _item.Master
					If master IsNot Nothing Then
						fanSpeed = GetString(FixedDatas.GetFanSpdNameID(_item.FanSpeed, master.FanSpeeds))
					End If
					_val.FanSpeed = fanSpeed

					.UnitList.Add(.UnitList.Count, _val)

				Next
			End If
		End With

	End Sub

	''' <summary>
	''' Explicit values 11 to 16 line up with the label cells written by setSheetTitle.
	''' </summary>
	Private Enum TitleCkey
		Title011 = 11			'Date
		Title012 = 12			'Revision No.
		Title013 = 13			'Installation location
		Title014 = 14			'Edition No.	
		Title015 = 15			'Drawing Title	
		Title016 = 16			'Data Source	

		Title10001 = 10001		'TitleTextCENTA
	End Enum

	''' <summary>
	''' Header keys count up from 1001 (Title, System, UnitTitle = 1003), and detail keys from 1101
	''' (UnitsModelName through UnitsAirVolume = 1105). UnitsAirVolume also addresses the header
	''' cell rewritten at offset -1.
	''' </summary>
	Private Enum Ckey
		Title = 1001			'タイトル
		System					'System

		UnitTitle				'Ventilators/ERVを入れる

		UnitsModelName = 1101	'Model Name
		UnitsUnitNameAndRoom	'Unit name&Room
		UnitsFloor				'Floor
		UnitsFanSpeed			'Fan Speed	
		UnitsAirVolume			'Air Volume
	End Enum
	''' <summary>
	''' Holds everything the sheet writes, filled by getValues; UnitList maps a 0-based position to
	''' one row's texts.
	''' </summary>
	Public Structure OutputValues
		Public Title As String
		Public SystemName As String
		Public UnitTitle As String
		Public OutOfSpec As Boolean
		Public UnitList As Dictionary(Of Integer, UnitListValue)
	End Structure
	Public Structure UnitListValue
		Public ModelName As String
		Public UnitNameAndRoom As String
		Public UnitsFloor As String
		Public FanSpeed As String
		Public AirVolume As String
	End Structure

#End Region

End Class
