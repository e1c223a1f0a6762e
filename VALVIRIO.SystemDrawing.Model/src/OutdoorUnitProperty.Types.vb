' Declares the nested types of the outdoor unit property dialog: a redraw callback delegate
' carrying a LargePACSysPos, private enums for grid columns, tab pages, sales data kinds, tube
' locations and option slots, and two classes of pixel layout constants. DrawSettings positions
' four unit images with their branch pipes, while DrawOu5 is a tighter layout for five units. In
' both classes each coordinate is derived from earlier ones, so changing a base value such as
' StartX, ImageSpan or TubeTop moves every branch and tube built on it.
Imports System.ComponentModel
Imports VALVIRIO.SystemDrawing.Model.CommonImageObject
Imports VALVIRIO.SystemDrawing.Model.CommonModule


Partial Public Class OutdoorUnitProperty
	Inherits DialogBaseBase

#Region "Event"


#Region "RefreshInfo"
	''' <summary>
	''' 再描画
	''' </summary>
	''' <remarks></remarks>
	Public Delegate Sub RefreshInfoEventHandler(ByVal lpPos As LargePACSysPos)
#End Region

#End Region

#Region "Enum定義"

	''' <summary>
	''' Column
	''' </summary>
	Private Enum AccCol
		''' <summary>
		''' Members take the implicit values 0, 1 and 2 in declaration order, so inserting or
		''' reordering one changes the integer every later member stands for.
		''' </summary>
		Uses
		Model
		Value
	End Enum

	''' <summary>
	''' タブ
	''' </summary>
	Private Enum OpTabIndex
		''' <summary>端末選択リスト</summary>
		Terminal
		''' <summary>外気処理１</summary>
		Unit1
		''' <summary>外気処理２</summary>
		Unit2
		''' <summary>外気処理３</summary>
		Unit3
		''' <summary>外気処理４</summary>
		Unit4
		''' <summary>追加オプション</summary>
		Option2

	End Enum

	''' <summary>
	''' 販売データ区分
	''' </summary>
	Private Enum SalesDataType
		''' <summary>部分負荷特性データ</summary>
		PartLoadTable
		''' <summary>販売データ</summary>
		SalesData
	End Enum

	''' <summary>
	''' 配管位置
	''' </summary>
	Private Enum TubeLocationKeys
		''' <summary>なし</summary>
		None = 0

		''' <summary>第１外気処理ユニット</summary>
		FirstOutdoorunit = 1

		''' <summary>第２外気処理ユニット</summary>
		SecondOutdoorunit = 2

		''' <summary>第３外気処理ユニット</summary>
		ThirdOutdoorunit = 3

		''' <summary>第４外気処理ユニット</summary>
		ForthOutdoorunit = 4

		''' <summary>第５外気処理ユニット</summary>
		FifthOutdoorunit = 5

		''' <summary>分岐管同士</summary>
		BranchToBranch = 10

		''' <summary>分岐管同士</summary>
		BranchToBranch2 = 11

		''' <summary>分岐管同士</summary>
		BranchToBranch3 = 12

		''' <summary>主管</summary>
		MainTube = 20

	End Enum

	''' <summary>
	''' オプション適用位置
	''' </summary>
	Private Enum SlotIndex

		''' <summary>スロット1</summary>
		Slot1
		''' <summary>スロット2</summary>
		Slot2
		''' <summary>スロット3</summary>
		Slot3
		''' <summary>スロット4</summary>
		Slot4
		''' <summary>スロット5</summary>
		Slot5

	End Enum

#End Region

#Region "プライベートクラス"

	''' <summary>
	''' 描画設定値定義
	''' </summary>
	Private Class DrawSettings

		''' <summary>
		''' Shared ReadOnly fields are initialized in textual order, so each derived field must stay
		''' below the fields it reads; moved above its source it would read 0.
		''' </summary>
		Public Shared ReadOnly StartX As Integer = 35
		Public Shared ReadOnly StartY As Integer = 30

		Public Shared ReadOnly ImageWidth As Integer = 80
		Public Shared ReadOnly ImageHeight As Integer = 154
		''' <summary>
		''' Horizontal step between unit images: 80 + 25 = 105, the image width plus a 25 px gap.
		''' </summary>
		Public Shared ReadOnly ImageSpan As Integer = ImageWidth + 25
		Public Shared ReadOnly ImageOffsetX As Integer = 5
		Public Shared ReadOnly ImageOffsetY As Integer = ImageOffsetX * 2

		Public Shared ReadOnly ImageElevationOffset As Integer = 60

		Public Shared ReadOnly TubeWidth As Integer = 6
		Public Shared ReadOnly TubeOffset As Integer = 61

		Public Shared ReadOnly TubeLeft As Integer = 10
		''' <summary>
		''' The main tube runs 10 px below the images: 30 + 154 + 10 = 194.
		''' </summary>
		Public Shared ReadOnly TubeTop As Integer = StartY + ImageHeight + 10

		Public Shared ReadOnly BalancePipeOffsetX As Integer = 10
		Public Shared ReadOnly BalancePipeOffsetY As Integer = 90

		Public Shared ReadOnly BranchWidth As Integer = 24
		''' <summary>
		''' Integer division: 24 \ 2 = 12 here and 32 \ 2 = 16 below.
		''' </summary>
		Public Shared ReadOnly BranchHalfWidth As Integer = BranchWidth \ 2
		Public Shared ReadOnly BranchHeight As Integer = 32
		Public Shared ReadOnly BranchHalfHeight As Integer = BranchHeight \ 2
		''' <summary>
		''' Distance of a branch's upper and lower tube lines from its vertical centre.
		''' </summary>
		Public Shared ReadOnly BranchTubeOffset As Integer = 5

		''' <summary>
		''' The first branch starts 10 px left of the first image, spanning X 25 to 49.
		''' </summary>
		Public Shared ReadOnly FirstBranchLeft As Integer = StartX - 10
		Public Shared ReadOnly FirstBranchRight As Integer = FirstBranchLeft + BranchWidth
		''' <summary>
		''' Centres the branch on the main tube: 194 - 16 = 178, which puts its tube lines at 189
		''' and 199.
		''' </summary>
		Public Shared ReadOnly FirstBranchTop As Integer = TubeTop - BranchHalfHeight
		Public Shared ReadOnly FirstBranchTopTubeY As Integer = FirstBranchTop + BranchHalfHeight - BranchTubeOffset
		Public Shared ReadOnly FirstBranchBottomTubeY As Integer = FirstBranchTop + BranchHalfHeight + BranchTubeOffset
		''' <summary>
		''' X of the first unit's drop tube: 35 + 61 = 96; each later unit adds one ImageSpan,
		''' giving 201, 306 and 411.
		''' </summary>
		Public Shared ReadOnly FirstOutdoorunitTubeX As Integer = StartX + TubeOffset

		Public Shared ReadOnly SecondBranchLeft As Integer = FirstBranchLeft + ImageSpan
		Public Shared ReadOnly SecondBranchRight As Integer = SecondBranchLeft + BranchWidth
		''' <summary>
		''' Each branch is centred on the previous branch's lower tube line: 199 - 16 = 183, giving
		''' tube lines at 194 and 204, so every branch sits 5 px lower than the one before.
		''' </summary>
		Public Shared ReadOnly SecondBranchTop As Integer = FirstBranchBottomTubeY - BranchHalfHeight
		Public Shared ReadOnly SecondBranchTopTubeY As Integer = SecondBranchTop + BranchHalfHeight - BranchTubeOffset
		Public Shared ReadOnly SecondBranchBottomTubeY As Integer = SecondBranchTop + BranchHalfHeight + BranchTubeOffset
		Public Shared ReadOnly SecondOutdoorunitTubeX As Integer = StartX + ImageSpan + TubeOffset

		''' <summary>
		''' Branches step right by one ImageSpan each: 25, 130, 235, 340.
		''' </summary>
		Public Shared ReadOnly ThirdBranchLeft As Integer = SecondBranchLeft + ImageSpan
		Public Shared ReadOnly ThirdBranchRight As Integer = ThirdBranchLeft + BranchWidth
		Public Shared ReadOnly ThirdBranchTop As Integer = SecondBranchBottomTubeY - BranchHalfHeight
		Public Shared ReadOnly ThirdBranchTopTubeY As Integer = ThirdBranchTop + BranchHalfHeight - BranchTubeOffset
		Public Shared ReadOnly ThirdBranchBottomTubeY As Integer = ThirdBranchTop + BranchHalfHeight + BranchTubeOffset
		Public Shared ReadOnly ThirdOutdoorunitTubeX As Integer = StartX + (ImageSpan * 2) + TubeOffset

		Public Shared ReadOnly ForthBranchLeft As Integer = ThirdBranchLeft + ImageSpan
		Public Shared ReadOnly ForthBranchRight As Integer = ForthBranchLeft + BranchWidth
		''' <summary>
		''' 209 - 16 = 193, with tube lines at 204 and 214, the lowest in this layout.
		''' </summary>
		Public Shared ReadOnly ForthBranchTop As Integer = ThirdBranchBottomTubeY - BranchHalfHeight
		Public Shared ReadOnly ForthBranchTopTubeY As Integer = ForthBranchTop + BranchHalfHeight - BranchTubeOffset
		Public Shared ReadOnly ForthBranchBottomTubeY As Integer = ForthBranchTop + BranchHalfHeight + BranchTubeOffset
		Public Shared ReadOnly ForthOutdoorunitTubeX As Integer = StartX + (ImageSpan * 3) + TubeOffset

	End Class

	''' <summary>
	''' Five-unit layout with narrower images and a shorter span so one more unit fits. Its members
	''' are Const, so every initializer must be a constant expression, and declaration order does
	''' not change the values.
	''' </summary>
	Private Class DrawOu5

		Public Const StartX As Integer = 20
		Public Const StartY As Integer = 30

		Public Const ImageWidth As Integer = 68
		''' <summary>
		''' 68 * 2 - 6 = 130.
		''' </summary>
		Public Const ImageHeight As Integer = ImageWidth * 2 - 6
		''' <summary>
		''' 68 + 22 = 90.
		''' </summary>
		Public Const ImageSpan As Integer = ImageWidth + 22
		Public Const ImageOffsetX As Integer = 5
		Public Const ImageOffsetY As Integer = ImageOffsetX * 2

		Public Const ImageElevationOffset As Integer = 55

		Public Const TubeWidth As Integer = 5
		Public Const TubeOffset As Integer = 51

		Public Const TubeLeft As Integer = 10
		''' <summary>
		''' The main tube runs 25 px below the images: 30 + 130 + 25 = 185.
		''' </summary>
		Public Const TubeTop As Integer = StartY + ImageHeight + 25

		Public Const BalancePipeOffsetX As Integer = 10
		Public Const BalancePipeOffsetY As Integer = 76

		Public Const BranchWidth As Integer = 24
		Public Const BranchHalfWidth As Integer = BranchWidth \ 2
		Public Const BranchHeight As Integer = 32
		Public Const BranchHalfHeight As Integer = BranchHeight \ 2
		Public Const BranchTubeOffset As Integer = 5

		''' <summary>
		''' Spans X 15 to 39, 5 px left of the first image.
		''' </summary>
		Public Const FirstBranchLeft As Integer = StartX - 5
		Public Const FirstBranchRight As Integer = FirstBranchLeft + BranchWidth
		''' <summary>
		''' 185 - 16 = 169, which puts the tube lines at 180 and 190.
		''' </summary>
		Public Const FirstBranchTop As Integer = TubeTop - BranchHalfHeight
		Public Const FirstBranchTopTubeY As Integer = FirstBranchTop + BranchHalfHeight - BranchTubeOffset
		Public Const FirstBranchBottomTubeY As Integer = FirstBranchTop + BranchHalfHeight + BranchTubeOffset
		''' <summary>
		''' 20 + 51 = 71; later units add 90 each, giving 161, 251, 341 and 431.
		''' </summary>
		Public Const FirstOutdoorunitTubeX As Integer = StartX + TubeOffset

		Public Const SecondBranchLeft As Integer = FirstBranchLeft + ImageSpan
		Public Const SecondBranchRight As Integer = SecondBranchLeft + BranchWidth
		''' <summary>
		''' Unlike DrawSettings, each lower branch adds a fixed 5 to the previous top instead of
		''' deriving from the previous lower tube line; both give the same 5 px step only while
		''' BranchTubeOffset is 5. Tops run 169, 174, 179, 184, 189.
		''' </summary>
		Public Const SecondBranchTop As Integer = FirstBranchTop + 5
		Public Const SecondBranchTopTubeY As Integer = SecondBranchTop + BranchHalfHeight - BranchTubeOffset
		Public Const SecondBranchBottomTubeY As Integer = SecondBranchTop + BranchHalfHeight + BranchTubeOffset
		Public Const SecondOutdoorunitTubeX As Integer = StartX + ImageSpan + TubeOffset

		Public Const ThirdBranchLeft As Integer = SecondBranchLeft + ImageSpan
		Public Const ThirdBranchRight As Integer = ThirdBranchLeft + BranchWidth
		Public Const ThirdBranchTop As Integer = SecondBranchTop + 5
		Public Const ThirdBranchTopTubeY As Integer = ThirdBranchTop + BranchHalfHeight - BranchTubeOffset
		Public Const ThirdBranchBottomTubeY As Integer = ThirdBranchTop + BranchHalfHeight + BranchTubeOffset
		Public Const ThirdOutdoorunitTubeX As Integer = StartX + (ImageSpan * 2) + TubeOffset

		Public Const ForthBranchLeft As Integer = ThirdBranchLeft + ImageSpan
		Public Const ForthBranchRight As Integer = ForthBranchLeft + BranchWidth
		Public Const ForthBranchTop As Integer = ThirdBranchTop + 5
		Public Const ForthBranchTopTubeY As Integer = ForthBranchTop + BranchHalfHeight - BranchTubeOffset
		Public Const ForthBranchBottomTubeY As Integer = ForthBranchTop + BranchHalfHeight + BranchTubeOffset
		Public Const ForthOutdoorunitTubeX As Integer = StartX + (ImageSpan * 3) + TubeOffset

		''' <summary>
		''' The fifth branch spans X 375 to 399 with tube lines at 200 and 210.
		''' </summary>
		Public Const FifthBranchLeft As Integer = ForthBranchLeft + ImageSpan
		Public Const FifthBranchRight As Integer = FifthBranchLeft + BranchWidth
		Public Const FifthBranchTop As Integer = ForthBranchTop + 5
		Public Const FifthBranchTopTubeY As Integer = FifthBranchTop + BranchHalfHeight - BranchTubeOffset
		Public Const FifthBranchBottomTubeY As Integer = FifthBranchTop + BranchHalfHeight + BranchTubeOffset
		Public Const FifthOutdoorunitTubeX As Integer = StartX + (ImageSpan * 4) + TubeOffset
	End Class

#End Region

End Class
