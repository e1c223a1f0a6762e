' Displays images as a scrollable grid of square thumbnail cells and tracks one selected image.
' Add copies each image into a Bitmap tagged with its path, and canDeleteImagePath records which
' paths the optional remove button may act on. RemoveAt, Clear and mouse selection keep that
' button's Enabled state in step. updateRowsCols derives columns, rows and scroll height from the
' control width, and every drawing routine maps an index to a cell with index Mod cols and index \
' cols, offset by the vertical scroll position.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel


Public Class ImageTempViewer

	''' <summary>
	''' Owns the Bitmap copies made by Add; RemoveAt and Clear dispose them. Each Tag holds the path
	''' given to Add.
	''' </summary>
	Private images As New ArrayList
	''' <summary>
	''' List.Remove drops only the first match, so a path added twice with canDelete keeps one entry
	''' after one of its images is removed.
	''' </summary>
	Private canDeleteImagePath As New List(Of String)()


	Private baseSize As Integer = 150       ' 拡大表示のサイズ
	Private thumbSize As Integer            ' 表示上のサムネイルサイズ
	Private cols As Integer                 ' 列数
	Private rows As Integer                 ' 行数
	''' <summary>
	''' With padding 2, updateRowsCols clamps thumbSize to 52, so each image fits a 48-pixel box
	''' inside a 56-pixel cell.
	''' </summary>
	Private gridSize As Integer = 56        ' グリッドサイズ
	Private gridPadding As Integer = 2      ' グリッド内でのパディング

	''' <summary>
	''' -1 means no selection.
	''' </summary>
	Private _selectedIndex As Integer   ' 現在選択されているイメージ

	''' <summary>削除ボタンコントロール</summary>
	Private _removeButton As Button

	Private framePen As Pen     ' 描画ペン

	Private frameErasePen As Pen
	Public Sub New()
		MyBase.New()

		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()

		' 画面描画用設定
		SetStyle(ControlStyles.DoubleBuffer, True)
		SetStyle(ControlStyles.UserPaint, True)
		SetStyle(ControlStyles.AllPaintingInWmPaint, True)

		' 白地で
		Me.BackColor = SystemColors.Window
		' 枠線
		framePen = New Pen(SystemColors.Highlight, 2)


		' thumbSize starts at the full cell size and is clamped the first time updateRowsCols runs
		' with a positive width.
		thumbSize = gridSize
		_selectedIndex = -1

		updateRowsCols()
	End Sub 'New


	Public Sub Add(ByVal image As Image, imagePath As String, Optional canDelete As Boolean = True)
		If canDelete Then
			canDeleteImagePath.Add(imagePath)
		End If
		' A copy is stored, so the caller keeps ownership of image; only the new cell is drawn
		' instead of invalidating the whole control.
		Dim bitmap As Bitmap = New Bitmap(image)
		bitmap.Tag = imagePath
		images.Add(bitmap)
		updateRowsCols()

		Dim g As Graphics = CreateGraphics()
		drawOne(g, images.Count - 1, False)
		g.Dispose()
	End Sub

	Public Sub RemoveCurrentImage()
		If (_selectedIndex >= 0) Then
			RemoveAt(_selectedIndex)
		End If
	End Sub

	''' <summary>指定したイメージを削除する</summary>
	''' <param name="index">インデックス</param>
	''' <remarks></remarks>
	Public Sub RemoveAt(ByVal index As Integer)
		Dim target As Image = CType(images.Item(index), Image)
		canDeleteImagePath.Remove(target.Tag.ToString())
		target.Dispose()
		images.RemoveAt(index)
		' Keeps the selection on the same image when an earlier one is removed. Removing the
		' selected image moves the selection to the image that slides into its place, or to the
		' new last one. Example: with 3 images and index 2 selected, removing 2 gives 1, and
		' removing 0 also gives 1.
		If (index < _selectedIndex) Then
			_selectedIndex -= 1
		End If

		' 選択位置が範囲外になったら末尾に(空なら-1)
		If (_selectedIndex > (images.Count - 1)) Then
			_selectedIndex = images.Count - 1
		End If
		' 必要に応じて行列数を更新
		updateRowsCols()
		Invalidate()
		If _removeButton IsNot Nothing Then
			_removeButton.Enabled = canDeleteImagePath.Contains(SelectedImagePath)
		End If
	End Sub


	''' <summary>イメージをクリア</summary>
	''' <remarks></remarks>
	Public Sub Clear()
		For Each t As Image In images
			t.Dispose()
		Next
		images.Clear()
		canDeleteImagePath.Clear()

		_selectedIndex = -1
		If _removeButton IsNot Nothing Then
			_removeButton.Enabled = False
		End If
		' 必要に応じて行列数を更新
		updateRowsCols()
		Invalidate()
	End Sub

	''' <summary>行列数を更新</summary>
	''' <remarks></remarks>
	Private Sub updateRowsCols()
		' Skipped while the width is 0, so cols keeps its previous value. Example: a width of 200
		' with thumbSize 52 gives 200 \ 56 = 3 columns; 7 images then need 3 rows and a scroll
		' height of 168.
		If Me.ClientSize.Width > 0 Then
			' コントロールの横幅に収まる列数を計算
			cols = Me.ClientSize.Width \ (thumbSize + gridPadding * 2)
			If (cols = 0) Then
				cols = 1
			End If

			' 全体が収まるのに必要な行数
			rows = images.Count \ cols
			If (images.Count Mod cols > 0) Then
				rows += 1
			End If

			' サムネイルサイズがグリッドに収まりきらない場合、サムネイルサイズを調整
			If (thumbSize > gridSize - gridPadding * 2) Then
				thumbSize = gridSize - gridPadding * 2
			End If

			AutoScrollMinSize = New Size(0, rows * gridSize)
		End If
	End Sub 'updateRowsCols

	''' <summary>汎用イメージ表示関数</summary>
	''' <param name="g">描画対象</param>
	''' <param name="image">表示イメージ</param>
	''' <param name="x">描画位置X</param>
	''' <param name="y">描画位置Y</param>
	''' <param name="w">描画幅</param>
	''' <param name="h">描画高さ</param>
	''' <remarks></remarks>
	Private Sub drawImageCenter(ByVal g As Graphics, ByVal image As Image, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
		' 全体に収まるように縮尺を計算
		Dim wr As Double = CType(w, Double) / CType(image.Width, Double)
		Dim hr As Double = CType(h, Double) / CType(image.Height, Double)
		Dim r As Double = Math.Min(wr, hr)

		' 最終的な描画サイズを算出
		Dim dw As Integer = CInt(image.Width * r)
		Dim dh As Integer = CInt(image.Height * r)

		g.DrawImage(image, x + (w - dw) \ 2, y + (h - dh) \ 2, dw, dh)
	End Sub 'drawImageCenter

	''' <summary>枠を書く</summary>
	''' <param name="g">描画対象</param>
	''' <param name="x">左座標</param>
	''' <param name="y">上座標</param>
	''' <param name="w">幅</param>
	''' <param name="h">高さ</param>
	''' <param name="draw">描くならtrue、消すならfalse</param>
	''' <remarks></remarks>
	Private Sub drawFrameRectangle(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal draw As Boolean)
		' Erasing redraws the frame in the background colour; the erase pen is rebuilt on each
		' call so it follows the current BackColor.
		frameErasePen = New Pen(Me.BackColor, 2)

		Dim p As Pen = CType(IIf(draw = True, framePen, frameErasePen), Pen)

		g.DrawRectangle(p, x + 2, y + 2, w - 4, h - 4)
		frameErasePen.Dispose()
	End Sub


	''' <summary>枠(グリッド)を描く</summary>
	''' <param name="g">描画ターゲット</param>
	''' <param name="index">インデックス</param>
	''' <remarks></remarks>
	Private Sub drawFrame(ByVal g As Graphics, ByVal index As Integer, draw As Boolean)
		' Here r is the column and c the row.
		Dim r As Integer = index Mod cols
		Dim c As Integer = index \ cols
		drawFrameRectangle(g, r * gridSize, c * gridSize + Me.AutoScrollPosition.Y, gridSize, gridSize, draw)
	End Sub 'drawFrame

	''' <summary>指定したイメージを描画</summary>
	''' <param name="g">描画対象</param>
	''' <param name="index">インデックス</param>
	''' <param name="selected">選択されているならtrue, されていないならfalse</param>
	''' <remarks></remarks>
	Private Sub drawOne(ByVal g As Graphics, ByVal index As Integer, ByVal selected As Boolean)
		Dim r As Integer = index Mod cols
		Dim c As Integer = index \ cols
		' The thumbnail box is inset by half the gap between cell and thumb plus the padding: with
		' cell 56 and thumb 52, the image fits a 48 by 48 box starting 4 pixels into the cell.
		drawImageCenter(g, CType(images.Item(index), System.Drawing.Image), r * gridSize + (gridSize - thumbSize) \ 2 + gridPadding, c * gridSize + (gridSize - thumbSize) \ 2 + gridPadding + Me.AutoScrollPosition.Y, thumbSize - (gridPadding * 2), thumbSize - (gridPadding * 2))
		If selected Then
			drawFrame(g, index, True)
		End If
	End Sub 'draw

	''' <summary>イメージ数</summary>
	Public ReadOnly Property ImagesCount() As Integer
		Get
			If images Is Nothing Then
				Return 0
			Else
				Return images.Count
			End If
		End Get
	End Property


	''' <summary>選択されているインデックス</summary>
	Public ReadOnly Property SelectedIndex() As Integer
		Get
			Return _selectedIndex
		End Get
	End Property


	''' <summary>選択されているイメージ</summary>
	Public ReadOnly Property SelectedImage() As Image
		Get
			If _selectedIndex = -1 OrElse images.Count <= _selectedIndex Then
				Return Nothing
			End If
			Return CType(images.Item(_selectedIndex), Image)
		End Get
	End Property


	''' <summary>選択されているイメージのパスを返す</summary>
	Public ReadOnly Property SelectedImagePath() As String
		Get
			If _selectedIndex = -1 OrElse images.Count <= _selectedIndex Then
				Return ""
			End If
			Return If(CType(images.Item(_selectedIndex), Image).Tag Is Nothing, "", CType(images.Item(_selectedIndex), Image).Tag.ToString())
		End Get
	End Property

	Public Property RemoveButton() As Button
		Get
			Return _removeButton
		End Get
		Set
			_removeButton = value
			' Here Enabled reflects whether anything is selected and whether that image's
			' path may be deleted.
			If _removeButton IsNot Nothing Then _removeButton.Enabled = _selectedIndex >= 0 AndAlso canDeleteImagePath.Contains(SelectedImagePath)
		End Set
	End Property

	''' <summary>描画処理</summary>
	''' <param name="e">PaintEventArgs</param>
	''' <remarks></remarks>
	Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
		MyBase.OnPaint(e)

		' Only rows touching the clip rectangle are drawn. Example: with no scroll, a clip from 0
		' with height 100 and cell 56, rows 0 and 1 are covered, so indices 0 to Min(2*cols,
		' count)-1 are drawn.
		Dim i As Integer = (-Me.AutoScrollPosition.Y + e.ClipRectangle.Y) \ gridSize
		Dim last As Integer = (-Me.AutoScrollPosition.Y + e.ClipRectangle.Y + e.ClipRectangle.Height) \ gridSize + 1
		Dim index As Integer = i * cols

		For n As Integer = index To Math.Min(last * cols, images.Count) - 1

			'        画像を描く
			drawOne(e.Graphics, n, (n = _selectedIndex))
		Next
	End Sub 'OnPaint

	Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
		MyBase.OnResize(e)

		' リサイズされた
		updateRowsCols()
		' 再描画
		Invalidate()
	End Sub 'OnResize

	''' <summary>マウスダウン</summary>
	''' <param name="e">イベント引数</param>
	''' <remarks></remarks>
	Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

		Dim c As Integer = e.X \ gridSize
		Dim i As Integer = ((e.Y - Me.AutoScrollPosition.Y) \ gridSize) * cols + c
		' c >= cols rejects clicks right of the last column, and an i past the end rejects empty
		' cells.
		If c >= cols OrElse i > images.Count - 1 Then
			Exit Sub
		End If

		If i <> _selectedIndex Then

			' 指定されたイメージが選択された
			Dim g As Graphics = CreateGraphics()
			' The old selection's frame is erased and its thumbnail redrawn before the new one is
			' framed, all on a temporary Graphics rather than a full repaint.
			If _selectedIndex <> -1 Then
				drawFrame(g, _selectedIndex, False)
				drawOne(g, _selectedIndex, False)
			End If
			_selectedIndex = i
			drawOne(g, _selectedIndex, True)
			g.Dispose()
			If _removeButton IsNot Nothing Then
				_removeButton.Enabled = canDeleteImagePath.Contains(SelectedImagePath)
			End If
		End If
		MyBase.OnMouseDown(e)
	End Sub 'OnMouseDown

	Protected Overrides Sub OnLostFocus(e As System.EventArgs)
		MyBase.OnLostFocus(e)
	End Sub

End Class
