' Declares, for ReportSheetOf_28, the title cell keys and two structures that group pipe data.
' TCCPipeInfo holds single PipeInfo fields, integer-keyed dictionaries and lists of PipeInfo and
' branch strings under the prefixes Pt1 to Pt4, V4TCTC and TCTC6. TCEUPipeInfo holds three single
' PipeInfo values.
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class ReportSheetOf_28 : Inherits ReportSheet
	''' <summary>
	''' Values are explicit and skip 2 to 10; Title10001 uses the same 10001 as the title keys of
	''' the other report sheets.
	''' </summary>
	Private Enum TitleCkey
		Title001 = 1			'Company	
		Title011 = 11			'Date	
		Title012 = 12			'Edition No.	
		Title013 = 13			'Revised	
		Title014 = 14			'Drawn	
		Title015 = 15			'Checked	
		Title10001 = 10001		'TitleTextCENTA
	End Enum

#Region "Structure TCCPipeInfo"

	''' <summary>
	''' As a value type, every dictionary and list field starts as Nothing until assigned. Copying
	''' the structure copies only the collection references, so the copies share the same
	''' collections.
	''' </summary>
	Public Structure TCCPipeInfo
		Public Pt1_AhuToKit As PipeInfo
		Public Pt2_AhuToBranch As PipeInfo
		Public Pt2_GasBranch As String
		Public Pt2_GasToKit As Dictionary(Of Integer, PipeInfo)
		Public Pt2_LiqBranch As String
		Public Pt2_LiqToKit As Dictionary(Of Integer, PipeInfo)

		Public Pt3_BranchToAhu1 As PipeInfo
		Public Pt3_BranchToAhu2 As PipeInfo
		Public Pt3_GasBranch As String
		Public Pt3_GasToKit As Dictionary(Of Integer, PipeInfo)
		Public Pt3_LiqBranch As String
		Public Pt3_LiqToKit As Dictionary(Of Integer, PipeInfo)

		Public Pt4_GasBranchUpToAhu1 As PipeInfo
		Public Pt4_GasBranchUpToBranchDown As PipeInfo
		Public Pt4_GasBranchDownToAhu2 As PipeInfo
		Public Pt4_GasBranchDownToAhu3 As PipeInfo
		Public Pt4_LiqBranchUpToLiqBranchDown As PipeInfo

		Public Pt4_GasBranch As Dictionary(Of Integer, String)
		Public Pt4_GasToKit As Dictionary(Of Integer, PipeInfo)
		Public Pt4_LiqBranch As Dictionary(Of Integer, String)
		Public Pt4_LiqToKit As Dictionary(Of Integer, PipeInfo)

		Public V4TCTC_Br_to_AHU As Dictionary(Of Integer, PipeInfo)
		Public V4TCTC_Br1_to_Br2_gas As PipeInfo
		Public V4TCTC_Br2_to_Br3_gas As PipeInfo
		Public V4TCTC_GasBranch As Dictionary(Of Integer, String)
		Public V4TCTC_Br_to_Dx As Dictionary(Of Integer, PipeInfo)
		Public V4TCTC_Br1_to_Br2_liq As PipeInfo
		Public V4TCTC_Br2_to_Br3_liq As PipeInfo
		Public V4TCTC_LiqBranch As Dictionary(Of Integer, String)
		Public V4TCTC_AHU_to_Dx As Dictionary(Of Integer, PipeInfo)


		Public TCTC6_Br_to_AHU As List(Of PipeInfo)
		Public TCTC6_Br_to_Br_gas As List(Of PipeInfo)
		Public TCTC6_Branch As List(Of String)
		Public TCTC6_Br_to_Dx As List(Of PipeInfo)
		Public TCTC6_Br_to_Br_liq As List(Of PipeInfo)
		Public TCTC6_Dx_to_AHU As List(Of PipeInfo)

	End Structure

#Region "TCTC"


#End Region



#End Region

#Region "Structure TCEUPipeInfo"

	''' <summary>
	''' Three independent PipeInfo fields, each a value held directly in the structure.
	''' </summary>
	Public Structure TCEUPipeInfo
		Public ToBranch As PipeInfo
		Public ToFSunit As PipeInfo
		Public ToKit As PipeInfo
	End Structure

#End Region

#Region "Value"

#End Region
End Class
