Imports System.Drawing


''' <summary>
''' 環境色を示す色
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoEnvironmentColors

	''' <summary>
	''' 背景の色
	''' </summary>
	''' <remarks></remarks>
	Public Background As Color = Color.Wheat

	''' <summary>
	''' 背景レイヤーの色
	''' </summary>
	''' <remarks></remarks>
	Public BackgroundLayer As Color = Color.FromArgb(192, 192, 192)	'グレイ

	''' <summary>
	''' レイヤービューの色
	''' </summary>
	''' <remarks>
	''' <para>このレイヤービューで作業をしている場合、参考として表示される他のレイヤービュー<see cref="SdoLayerView">SdoLayerView</see>の色を定義いたします</para>
	''' <para>これは参考図形の描画色を示すものではありません</para>
	''' </remarks>
	Public ReferenceViewLayer As Color = Color.FromArgb(192, 192, 192)	'グレイ

	''' <summary>
	''' 用紙の色
	''' </summary>
	''' <remarks></remarks>
	Public Paper As Color = Color.White

	''' <summary>
	''' 用紙の枠の色
	''' </summary>
	''' <remarks></remarks>
	Public PaperBorder As Color = Color.Black

	''' <summary>
	''' 用紙のヘッダーの色
	''' </summary>
	''' <remarks></remarks>
	Public PaperHeader As Color = Color.Black

	''' <summary>
	''' 用紙内部のハードマージン線の色
	''' </summary>
	''' <remarks></remarks>
	Public PaperHardMargin As Color = Color.White


	''' <summary>
	''' コンストラクタ
	''' </summary>
	''' <remarks></remarks>
	Public Sub New()
	End Sub

	''' <summary>
	''' コピーコンストラクタ
	''' </summary>
	''' <param name="environmentColors">コピー元</param>
	''' <remarks></remarks>
	Public Sub New(ByVal environmentColors As SdoEnvironmentColors)
		' Color is a structure, so each field is copied as a value and later changes to either
		' instance do not reach the other. environmentColors must not be Nothing.
		Me.Background = environmentColors.Background
		Me.BackgroundLayer = environmentColors.BackgroundLayer
		Me.ReferenceViewLayer = environmentColors.ReferenceViewLayer
		Me.Paper = environmentColors.Paper
		Me.PaperBorder = environmentColors.PaperBorder
		Me.PaperHeader = environmentColors.PaperHeader
		Me.PaperHardMargin = environmentColors.PaperHardMargin
	End Sub

End Class
