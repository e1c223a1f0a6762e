' Edits the text, font, height and color of either one text shape or a selection of comment text
' shapes. The single-shape constructor copies that shape's values into the controls. The selection
' constructor compares every Comment-tagged shape and, where values differ, leaves that control
' blank and sets a matching "various" flag. The font, color and height handlers clear the matching
' flag once the user picks a value. RefrectionData(selection) writes back only properties whose
' flag is False, and a KeyPress handler caps the text's Shift_JIS byte length when the text box
' Tag holds a comment status.
#Region " Imports宣言 "
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects
#End Region

''' <summary>
''' テキストオブジェクトのプロパティ設定ダイアログクラスです。
''' </summary>
''' <remarks></remarks>
Partial Public Class InstDiagEditTextDialog
	Inherits DialogBase

#Region " メンバー定数/変数定義 "
	'設定いただきたいコメント
	Private _comment As Comment = Nothing
	'テキスト進入値異なる場合
	Private _heightVarious As Boolean = False
	'テキスト表示内容
	Private _textVarious As Boolean = False
	'テキストの色異なる場合
	Private _colorVarious As Boolean = False
	'フォントの種類異なる場合
	Private _fontVarious As Boolean = False
#End Region

	''' <summary>
	''' コンストラクタです。
	''' </summary>
	''' <param name="shape">コメントを表すテキストオブジェクト</param>
	''' <remarks></remarks>
	Public Sub New(Optional ByVal shape As SdoTextShape = Nothing)

		' この呼び出しは、Windows フォーム デザイナで必要です。
		Call InitializeComponent()


		' InitializeComponent() 呼び出しの後で初期化. 
		Call Me.InitializeForm()

		'最大、最小値を設定する
		'#Jのみ設定
		Me.textHeightNumericUpDown.Minimum = 2
		' These limits match the range checks further down. Assigning a NumericUpDown Value
		' outside Minimum..Maximum throws ArgumentOutOfRangeException, which is why each
		' assignment is guarded.
		Me.textHeightNumericUpDown.Maximum = 300

		'テキストオブジェクトが存在する場合表示されている文字列を表示させる
		If (Not (shape Is Nothing)) Then
			Me.commentTextBox.Text = shape.Text
			' The label borrows the shape's font name and style but keeps the dialog's own size,
			' so it shows the face rather than the real height. RefrectionData later reads the
			' name and style back from this Font.
			Me.fontNameLabel.Font = New Font(shape.TextFontName, Me.Font.Size, shape.TextFontStyle)
			Me.fontNameLabel.Text = Me.fontNameLabel.Font.Name
			Dim text As Single = shape.TextFontHeight
			' A height outside 2..300, such as 1.5, is skipped, and the control keeps its current
			' value.
			If text >= 2 AndAlso text <= 300 Then
				Me.textHeightNumericUpDown.Value = shape.TextFontHeight
			End If
			Me.colorSamplePictureBox.BackColor = shape.TextColor
		Else
			Me.commentTextBox.Text = ""
			Me.fontNameLabel.Font = New System.Drawing.Font(Me.Font.Name, Me.Font.Size) 'ADD 2012/07/31
			Me.fontNameLabel.Text = Me.fontNameLabel.Font.Name
			' A new comment starts at height 18 in black.
			Me.textHeightNumericUpDown.Value = 18
			Me.colorSamplePictureBox.BackColor = Color.Black
		End If

		'ウィンドウの初期化
		Call Me.initializeWindow(Me)
		Me.Text = Me.getString("D0007F0000")

		Return

	End Sub
	''' <summary>
	''' コンストラクタです。
	''' </summary>
	''' <param name="SdoShapeCollectionelection"></param>
	''' <remarks></remarks>
	Public Sub New(ByVal SdoShapeCollectionelection As SdoShapeSelection)

		' この呼び出しは、Windows フォーム デザイナで必要です。
		Call InitializeComponent()

		' InitializeComponent() 呼び出しの後で初期化. 
		Call Me.InitializeForm()
		'選択オブジェクトよりコメントの属するオブジェクトを取得
		'テキスト情報部設定する

		'最大、最小値を設定する
		Me.textHeightNumericUpDown.Minimum = 2
		Me.textHeightNumericUpDown.Maximum = 300
		'フォント

		Dim text As String = ""
		Dim textTaken As Boolean = False
		' Color.Empty and the 0 height below mark "no value taken yet". A shape whose own color is
		' Empty, or whose height is 0, therefore lets the next shape become the reference.
		Dim color As Color = Color.Empty
		Dim font As Font = Nothing
		Dim fontHeight As Single = 0
		Dim fontstyle As FontStyle = FontStyle.Regular
		'テキスト編集切り替え(不許可)　通常true
		Dim textEditValidity As Boolean = True

		'切り替え用のコメントステータス
		Dim ContentStatus As CommentStatusKeys = 0
		'コメント複数選択時　色選択無効
		Dim disableColorSelection As Boolean = False

		' Shapes whose Tag is not a Comment are ignored by every comparison. A Comment-tagged
		' shape is cast to SdoTextShape, so any other shape type would throw InvalidCastException
		' here.
		For Each shape As SdoShape In SdoShapeCollectionelection
			If TypeOf shape.Tag Is Comment Then
				Dim comment As Comment = CType(shape.Tag, Comment)
				Dim textShape As SdoTextShape = CType(shape, SdoTextShape)

				Select Case textShape.LayerKey
					' Layers 106, 110, 111 and 112 skip every check, so they neither lock the text
					' nor disable the color group.
					Case 106, 110, 111, 112
					Case 120
						textEditValidity = False
					Case Else
						' In editing mode, a comment owned by a Tube disables the color group for
						' the whole selection.
						If _document.ActiveSystem.OperationMode = OperationModeKeys.Editing AndAlso Not comment.OwnerObject Is Nothing AndAlso TypeOf (comment.OwnerObject) Is Tube Then
							disableColorSelection = True
						End If
						If textShape.LayerKey = 102 Then
							textEditValidity = False
						Else
							'エラーコメント以外の不許可条件のステータスのみ
							Select Case comment.Status
								Case CommentStatusKeys.CheckComment, CommentStatusKeys.RefrigeratingPiping, CommentStatusKeys.ElementDiagram, CommentStatusKeys.RevisionHistoryComment, CommentStatusKeys.SerialNoComment
									textEditValidity = False
								' These statuses keep the text editable, but the status is
								' recorded so a byte limit can be applied. If several match, the
								' last comment wins.
								Case CommentStatusKeys.OutdoorUnit, CommentStatusKeys.IndoorUnit, CommentStatusKeys.NoteTextComment
									'作図番号のみ変更可　☆とする
									ContentStatus = comment.Status
							End Select
						End If
				End Select


				' Until a comment's text has been taken, the next comment's text becomes the
				' value to compare against.
				If _textVarious = False Then
					If Not textTaken Then
						text = comment.Shape.Text
						textTaken = True
					Else
						If comment.Shape.Text = text Then
							'処理なし
						Else
							'異なる場合
							_textVarious = True
							' After the first mismatch, the text is blanked and no further texts
							' are compared. Note that the text is taken from comment.Shape rather
							' than textShape.
							text = ""
						End If
					End If
				End If

				' Example: colors black, black, red give black, then black, then a mismatch. Color
				' becomes Empty, the flag is set, and the sample box keeps whatever color it
				' already had.
				If _colorVarious = False Then
					'ﾃｷｽﾄ色設定
					If color = Color.Empty Then
						color = textShape.TextColor
					Else
						If textShape.TextColor = color Then
							'処理なし
						Else
							'異なる場合
							color = Color.Empty
							_colorVarious = True
						End If
					End If
				End If

				If _heightVarious = False Then
					'文字高さ
					If fontHeight = 0 Then
						fontHeight = textShape.TextFontHeight
					Else
						If textShape.TextFontHeight = fontHeight Then
							'処理なし
						Else
							'異なる場合
							_heightVarious = True
						End If
					End If
				End If

				If _fontVarious = False Then
					If font Is Nothing Then
						fontstyle = textShape.TextFontStyle
						' Size 9 only affects the label's display. Fonts are compared by name and
						' style alone, so differing heights never mark the font as various.
						font = New Font(textShape.TextFontName, 9, fontstyle)
					Else
						If textShape.TextFontName = font.Name And textShape.TextFontStyle = fontstyle Then
							'処理なし
						Else
							'異なる場合
							_fontVarious = True
						End If
					End If
				End If

			End If

		Next

		' Forcing _textVarious keeps the text from being written back. The box is cleared and
		' disabled, so its length stays 0 and cannot reset the flag in RefrectionData.
		If textEditValidity = False Then
			Me._textVarious = True
			Me.commentTextBox.Text = ""
			Me.commentTextBox.Enabled = False
		ElseIf _textVarious = False Then
			Me.commentTextBox.Text = text
			' The Tag is set only when all texts agree. It switches on the byte limit in
			' commentText_input.
			Select Case ContentStatus
				Case CommentStatusKeys.OutdoorUnit, CommentStatusKeys.IndoorUnit, CommentStatusKeys.NoteTextComment
					Me.commentTextBox.Tag = ContentStatus
			End Select
		End If

		If _colorVarious = False Then
			Me.colorSamplePictureBox.BackColor = color
			Me.fontNameLabel.ForeColor = color
		End If

		If _heightVarious = False Then
			' Assigning a new Value raises ValueChanged, which clears _heightVarious. That is
			' harmless here because the flag is already False.
			If fontHeight >= 2 And fontHeight <= 300 Then
				Me.textHeightNumericUpDown.Value = fontHeight
			End If
		End If

		' When fonts differ, or no Comment shape was found, the label keeps its current font and
		' shows no name.
		If _fontVarious = False AndAlso Not font Is Nothing Then
			Me.fontNameLabel.Font = font
			Me.fontNameLabel.Text = font.Name
		Else
			Me.fontNameLabel.Text = ""
		End If

		Me._colorGroupBox.Enabled = Not disableColorSelection

		'ウィンドウの初期化
		Call Me.initializeWindow(Me)
		Me.Text = Me.getString("D0007F0000")

		Return

	End Sub


#Region " フォント選択ボタン押下処理 "
	''' <summary>
	''' フォント選択ボタン押下処理です。
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub chooseFontButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chooseFontButton.Click

		'フォントダイアログボックス生成
		Dim fontDialog As New FontDialog

		'初期フォントをサンプルのフォントへ設定
		fontDialog.Font = Me.fontNameLabel.Font
		'Allow vertical fonts
		fontDialog.AllowVerticalFonts = True
		'Accept only fonts installed in the system
		fontDialog.FontMustExist = True

		' Picking a font or a color clears the matching flag, so RefrectionData(selection) applies
		' it to every text shape.
		If (fontDialog.ShowDialog() = DialogResult.OK) Then

			Me.fontNameLabel.Font = fontDialog.Font
			Me.fontNameLabel.Text = fontDialog.Font.Name 'ADD 2012/07/31
			_fontVarious = False
		End If

		'フォントダイアログボックスの破棄
		Call fontDialog.Dispose()


		Return

	End Sub
#End Region

#Region " 色選択ボタン押下処理 "
	''' <summary>
	''' 色選択ボタン押下処理です。
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub chooseColorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chooseColorButton.Click
		'カラーダイアログボックス生成
		Dim colorDialog As New ColorDialog

		'初期色をサンプルの色へ設定
		colorDialog.Color = Me.colorSamplePictureBox.BackColor

		If (colorDialog.ShowDialog() = DialogResult.OK) Then
			Me.colorSamplePictureBox.BackColor = colorDialog.Color
			Me.fontNameLabel.ForeColor = colorDialog.Color 'ADD 2012/07/31
			_colorVarious = False
		End If

		'カラーダイアログボックスの破棄
		Call colorDialog.Dispose()

		Return

	End Sub
#End Region

#Region " テキスト高さの値変更処理 "
	''' <summary>
	''' テキスト高さの値変更処理です。
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub textHeightNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles textHeightNumericUpDown.ValueChanged

		' ValueChanged is raised only when the value actually changes. Re-entering the height
		' already shown does not clear the flag.
		_heightVarious = False

	End Sub
#End Region

#Region " テキスト変更処理 "
	''' <summary>
	''' テキスト変更処理です。
	''' </summary>
	''' <param name="txtShape">コメントを表すテキストオブジェクト</param>
	''' <remarks></remarks>
	Public Sub RefrectionData(ByVal txtShape As Belnedex.DrawingObjects.SdoTextShape)

		' This overload ignores every "various" flag and writes all five properties. The Decimal
		' height is converted to Single.
		txtShape.Text = Me.commentTextBox.Text
		txtShape.TextFontHeight = Me.textHeightNumericUpDown.Value
		txtShape.TextFontName = Me.fontNameLabel.Font.Name
		txtShape.TextFontStyle = Me.fontNameLabel.Font.Style 'ADD 2012/07/31
		txtShape.TextColor = Me.colorSamplePictureBox.BackColor
		txtShape.Refresh()

		Return

	End Sub
#End Region

#Region " その他変更処理 "
	''' <summary>
	''' 
	''' </summary>
	''' <param name="selection"></param>
	''' <remarks></remarks>
	Public Sub RefrectionData(ByVal selection As SdoShapeSelection)

		'文字列が存在する場合処理を行う 20120809 追加
		If _textVarious AndAlso Me.commentTextBox.Text.Length > 0 Then

			' Typed text replaces differing texts. The trimmed-length check in the loop still
			' blocks whitespace-only text, for example "  ", from being written.
			_textVarious = False

		End If


		Dim indoorList As Boolean = False
		Dim outdoorList As Boolean = False
		Dim CheckList As Boolean = False
		Dim RefrigeratingPipingList As Boolean = False
		Dim ElementDiagList As Boolean = False
		Dim TubeList As Boolean = False

		Dim Height As Single = 0
		Dim Text As String = ""
		Dim style As FontStyle = FontStyle.Regular
		Dim Color As Color = Color.Transparent

		' Unlike the constructor, every SdoTextShape in the selection is updated here, not only
		' the Comment-tagged ones.
		For i As Integer = 0 To selection.Count - 1
			If TypeOf (selection.ItemAt(i)) Is SdoTextShape Then
				Dim textShape As SdoTextShape = selection.ItemAt(i)
				'文字列
				If _textVarious = False AndAlso Strings.Trim(Me.commentTextBox.Text).Length > 0 Then
					textShape.Text = Me.commentTextBox.Text
					If Not textShape.Tag Is Nothing AndAlso TypeOf (textShape.Tag) Is Comment Then
						Dim comment As Comment = CType(textShape.Tag, Comment)
						'図番 コメントの種類を判断
						Select Case comment.Status
							Case CommentStatusKeys.NoteTextComment
							Case CommentStatusKeys.OutdoorUnit
								' The owner is assumed to match its status. The unit's drawing
								' number is kept equal to the comment text.
								DirectCast(comment.OwnerObject, OutdoorUnit).DrawingNumber = textShape.Text
							Case CommentStatusKeys.IndoorUnit
								DirectCast(comment.OwnerObject, IndoorUnit).DrawingNumber = textShape.Text
						End Select
					End If
				End If
				'文字の大きさ
				If _heightVarious = False Then
					' Height, Text, style and Color come from the dialog controls, so each pass
					' assigns the same values. They stay 0, "", Regular and Transparent when the
					' matching flag is True.
					Height = Me.textHeightNumericUpDown.Value
					textShape.TextFontHeight = Height
				End If
				'フォント
				If _fontVarious = False Then
					textShape.TextFontName = Me.fontNameLabel.Font.Name
					textShape.TextFontStyle = Me.fontNameLabel.Font.Style 'ADD 2012/07/31
					Text = Me.fontNameLabel.Font.Name
					style = Me.fontNameLabel.Font.Style
				End If
				'色
				If _colorVarious = False Then
					textShape.TextColor = Me.colorSamplePictureBox.BackColor
					Color = Me.colorSamplePictureBox.BackColor
				End If

				textShape.Refresh()
				'寸法の再作図を行うか判断を行う
				'再作図条件
				'1.フォントの変更
				'2.文字の大きさを変更
				'3.色を変更
				If Not _heightVarious OrElse Not _fontVarious OrElse Not _colorVarious Then

					If Not textShape.Tag Is Nothing AndAlso TypeOf (textShape.Tag) Is Comment Then

						' Only these owner types raise a flag; other owner types are ignored here.
						Select Case GlobalModule.GetObjectType(DirectCast(textShape.Tag, Comment).OwnerObject)

							Case ObjectTypeKeys.RefrigeratingPipe
								RefrigeratingPipingList = True
							Case ObjectTypeKeys.ElementDiagram
								ElementDiagList = True
							Case ObjectTypeKeys.室内機
								indoorList = True
							Case ObjectTypeKeys.室外機
								outdoorList = True
							Case ObjectTypeKeys.配管
								TubeList = True
							Case ObjectTypeKeys.CheckComment
								CheckList = True
						End Select

					End If
				End If


			End If
		Next

		If Not _heightVarious OrElse Not _fontVarious OrElse Not _colorVarious Then
			' A single call after the loop passes the collected owner-type flags together with the
			' applied values.
			_document.ActiveSystem.Drawing.RefrectionCommentFontHeight(Height, Text, style, Color, indoorList, outdoorList, CheckList, RefrigeratingPipingList, ElementDiagList, TubeList)
		End If

	End Sub
#End Region

	Private Sub TextProperty_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

	End Sub

	Private Sub TextProperty_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

	End Sub

#Region " 色サンプルダブルクリック処理 "
	''' <summary>
	''' 色サンプルダブルクリック処理です。
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub colorSamplePictureBox_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles colorSamplePictureBox.DoubleClick

		' Double-clicking the sample opens the same color dialog as the button.
		Call Me.chooseColorButton.PerformClick()

		Return

	End Sub
#End Region

	''' <summary>
	''' 入力された文字列をバイト数のチェックを行います。
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub commentText_input(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles commentTextBox.KeyPress

		'バックスペースは押せるようにする
		If e.KeyChar = ControlChars.Back Then
			' Backspace always gets through, even when the text is already over the limit.
			Return
		End If

		'タグ情報が存在する場合、処理を行う
		If Not Me.commentTextBox.Tag Is Nothing Then

			' The Tag is set only by the selection constructor, so the single-shape dialog has no
			' byte limit.
			Dim status As CommentStatusKeys = CType(Me.commentTextBox.Tag, CommentStatusKeys)
			Dim ByteCount As Integer = 0
			Select Case status

				Case CommentStatusKeys.OutdoorUnit, CommentStatusKeys.IndoorUnit
					' Shift_JIS counts double-byte characters as 2 bytes. For example, eight of
					' them fill 16 bytes, and the ninth keystroke is rejected.
					ByteCount = 16
				Case CommentStatusKeys.NoteTextComment
					ByteCount = 32
			End Select

			' The key is appended at the end, whatever the caret position or selection, so the
			' byte count is only an estimate of the resulting text.
			Dim checkText As String = Me.commentTextBox.Text & e.KeyChar
			Dim itemText As String = ""
			If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(checkText) > ByteCount Then
				' The keystroke is cancelled, and the box is set to the longest prefix that fits.
				' Example: 15 bytes plus a 2-byte character gives 17, so dropping the new
				' character restores the original 15-byte text.
				e.Handled = True
				For i As Integer = checkText.Length To 1 Step -1
					itemText = checkText.Substring(0, i)
					If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(itemText) <= ByteCount Then
						Me.commentTextBox.Text = itemText
						Exit Sub
					End If
				Next
			End If

		End If

	End Sub

	''' <summary>
	''' OK処理
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okButton.Click

		' Setting DialogResult on a modal form closes it with this result.
		Me.DialogResult = System.Windows.Forms.DialogResult.OK

	End Sub

	''' <summary>
	''' キャンセル処理
	''' </summary>
	''' <param name="sender"></param>
	''' <param name="e"></param>
	''' <remarks></remarks>
	Private Sub cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancel_Button.Click

		' Closing with Cancel makes no changes here. Shapes change only when RefrectionData is
		' called.
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

	End Sub

End Class
