' Holds a picture as a grid of tiles. Each tile is a bitmap placed at an offset in the full
' picture, with a viewport marking which of its pixels belong to that tile. FromImageInfo cuts a
' bitmap into tiles of at most 1024 by 1024 pixels, each copied with up to 8 neighbouring pixels
' around it; any other image stays one item that keeps its file bytes. DrawImage maps every tile
' onto a destination given by three points, scaling, rotating and skipping tiles outside the clip,
' and ToOneImage joins the tiles back into one bitmap. WriteXml and FromXml keep each tile as its
' own file in a data folder, Serialize and Deserialize keep them as one byte stream, and
' ImageZoomQuality holds the drawing modes for enlarging and reducing.
Imports System.IO
Imports System.Xml
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

Imports Belnedex.DrawingObjects.Utilities

<[Serializable]> _
Public Class SdoDivideImage
	Implements IDisposable

	'分割图像的最大宽度和高度,前者对应列数,后者对应行数,余量
	Private Shared ReadOnly _divideImageWidthPixel As Integer = 1024
	Private Shared ReadOnly _divideImageHeightPixel As Integer = 1024
	Private Shared ReadOnly _divideImageMarginPixel As Integer = 8
	''' <summary>
	''' 图像的宽度
	''' </summary>
	''' <remarks></remarks>
	Public Width As Integer = 0

	''' <summary>
	''' 图像的高度
	''' </summary>
	''' <remarks></remarks>
	Public Height As Integer = 0
	''' <summary>
	''' Tiles in the order they were added; ToOneImage and DrawImage draw them in this order, and
	''' GetPointInDivideImageItem returns the first match.
	''' </summary>
	Private _items As SdoDivideImageCollection = New SdoDivideImageCollection()

	Private _isDisposed As Boolean = False

	''' <summary>
	''' 构造函数
	''' </summary>
	''' <remarks></remarks>
	Public Sub New(ByVal width As Integer, ByVal height As Integer)
		Me.Width = width
		Me.Height = height
	End Sub

	''' <summary>
	''' Drops only the reference to the tile collection, and only on the first call; afterwards
	''' Items returns Nothing, so members that read Items must not be called.
	''' </summary>
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not _isDisposed Then
			_items = Nothing

			_isDisposed = True
		End If
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

	''' <summary>
	''' 所有小碎图集合
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property Items() As SdoDivideImageCollection
		Get
			Return _items
		End Get
	End Property

	''' <summary>
	''' 是否元文件
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function IsMetaFile() As Boolean
		' True only for a single item whose image is a Metafile; a small bitmap that fits in one
		' tile also gives one item but returns False.
		Dim isMeta As Boolean = False
		If Me.Items.Count = 1 Then
			If TypeOf Me.Items(0).ImageInfo.Image Is Imaging.Metafile Then
				isMeta = True
			End If
		End If
		Return isMeta
	End Function

	''' <summary>
	''' 将碎图转为单一图像字节数组
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function ToOneImageBytes() As Byte()
		' With one item that still has its file bytes, those bytes are returned as they are,
		' keeping the original encoding; otherwise the tiles are joined by ToOneImage, encoded as
		' PNG, and the joined image is disposed.
		Dim byteArray As Byte() = Nothing
		If Me.Items.Count = 1 AndAlso Me.Items(0).ImageInfo.FileBytes IsNot Nothing Then
			byteArray = Me.Items(0).ImageInfo.FileBytes
		Else
			Dim img As Image = Me.ToOneImage()
			byteArray = SdoImageInfo.ToPngImageBytes(img)
			img.Dispose()
		End If
		Return byteArray
	End Function

	''' <summary>
	''' 将碎图转为单一大图像
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function ToOneImage() As Image
		' The caller owns the returned image: a single item with file bytes is decoded again from
		' those bytes; otherwise each tile's viewport is drawn at its offset onto a Width by
		' Height bitmap.
		Dim img As Image = Nothing
		If Me.Items.Count = 1 AndAlso Me.Items(0).ImageInfo.FileBytes IsNot Nothing Then
			img = SdoImageInfo.CreateImage(Me.Items(0).ImageInfo.FileBytes)
		Else
			img = New Bitmap(Me.Width, Me.Height)
			Dim g As Graphics = Graphics.FromImage(img)
			For Each divideImage1 As SdoDivideImageItem In Me.Items
				Dim imageOrigin As Point = New Point(0, 0)
				Dim imageOffsetX1 As Integer = divideImage1.OffsetX
				Dim imageOffsetX2 As Integer = divideImage1.OffsetX + divideImage1.Viewport.Width
				Dim imageOffsetY1 As Integer = divideImage1.OffsetY
				Dim imageOffsetY2 As Integer = divideImage1.OffsetY + divideImage1.Viewport.Height
				Dim resultImageOrigin As Point = New Point(imageOrigin.X + imageOffsetX1, imageOrigin.Y + imageOffsetY1)
				Dim resultImageEnd As Point = New Point(imageOrigin.X + imageOffsetX2, imageOrigin.Y + imageOffsetY2)
				Dim resultImageP3 As Point = New Point(resultImageOrigin.X, resultImageEnd.Y)
				Dim resultImageP4 As Point = New Point(resultImageEnd.X, resultImageOrigin.Y)
				' The points are the upper-left, upper-right and lower-left corners, in that
				' order. For a tile at offset (1024, 0) with viewport (8, 8, 1024, 1024), they are
				' (1024, 0), (2048, 0) and (1024, 1024), so the margin is left out.
				Dim resultImagePs As Point() = {resultImageOrigin, resultImageP4, resultImageP3}
				Try
					g.DrawImage(divideImage1.ImageInfo.Image, resultImagePs, divideImage1.Viewport, GraphicsUnit.Pixel)
				Catch ex As Exception
				End Try
			Next
			g.Dispose()
		End If
		Return img
	End Function


	''' <summary>
	''' 获取指定位置所在的小图元素
	''' </summary>
	''' <param name="x"></param>
	''' <param name="y"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Protected Function GetPointInDivideImageItem(ByVal x As Integer, ByVal y As Integer) As SdoDivideImageItem
		' Returns the first item whose box contains the point, with both edges inclusive, or
		' Nothing when none does. The box starts at the item's offset and is sized by its tile
		' bitmap, not its viewport.
		Dim divideImage As SdoDivideImageItem = Nothing
		For Each divideImage1 As SdoDivideImageItem In Me.Items
			If x >= divideImage1.OffsetX AndAlso x <= divideImage1.OffsetX + divideImage1.ImageInfo.Width - 1 AndAlso y >= divideImage1.OffsetY AndAlso y <= divideImage1.OffsetY + divideImage1.ImageInfo.Height - 1 Then
				divideImage = divideImage1
				Exit For
			End If
		Next
		Return divideImage
	End Function

	''' <summary>
	''' 导入
	''' </summary>
	''' <param name="source"></param>
	''' <remarks></remarks>
	Public Sub Import(ByVal source As SdoDivideImage)
		' Copies the size and adds the source's item objects themselves, so both instances share
		' the same tiles; importing an instance into itself leaves it empty, because Clear empties
		' the shared list before AddRange reads it.
		Me.Width = source.Width
		Me.Height = source.Height
		Me._items.Clear()
		Me._items.AddRange(source.Items)
	End Sub

	''' <summary>
	''' Lays the picture's top edge along destP2.Y from destP1.X to destP2.X, with its left edge
	''' running from there to destP1.Y.
	''' </summary>
	Public Sub DrawImage(ByVal device As SdoDevice, ByVal destP1 As SdoPoint, ByVal destP2 As SdoPoint, ByVal imageZoomQuality As ImageZoomQuality, ByVal imageAttr As ImageAttributes)
		Dim destPs As Point() = New Point(2) {}
		destPs(0) = device.GetDevicePoint(destP1.X, destP2.Y)
		destPs(1) = device.GetDevicePoint(destP2.X, destP2.Y)
		destPs(2) = device.GetDevicePoint(destP1.X, destP1.Y)
		Me.DrawImage(device.Graph, destPs, imageZoomQuality, imageAttr)
	End Sub

	''' <summary>
	''' Point 3 of wps becomes the picture's origin, point 2 the end of its top edge and point 0 the
	''' end of its left edge; point 1 is not read, but wps must hold at least four points.
	''' </summary>
	Public Sub DrawImage(ByVal device As SdoDevice, ByVal wps As SdoPointCollection, ByVal imageZoomQuality As ImageZoomQuality, ByVal imageAttr As ImageAttributes)
		Dim destPs As Point() = New Point(2) {}
		destPs(0) = device.GetDevicePoint(wps.Item(3))
		destPs(1) = device.GetDevicePoint(wps.Item(2))
		destPs(2) = device.GetDevicePoint(wps.Item(0))
		Me.DrawImage(device.Graph, destPs, imageZoomQuality, imageAttr)
	End Sub

	''' <summary>
	''' destPs gives where the picture's upper-left corner, the end of its top edge and the end of
	''' its left edge land. Each tile is placed by scaling its offsets, then rotating about
	''' destPs(0) when the top edge is slanted.
	''' </summary>
	Public Sub DrawImage(ByVal g As Graphics, ByVal destPs As Point(), ByVal imageZoomQuality As ImageZoomQuality, ByVal imageAttr As ImageAttributes)
		Dim destP1 As Point = destPs(0)
		Dim destP2 As Point = destPs(1)
		Dim destP3 As Point = destPs(2)
		Dim destP4 As Point = New Point(destPs(2).X + destPs(1).X - destPs(0).X, destPs(2).Y + destPs(1).Y - destPs(0).Y)
		Dim destWidth As Integer = destP2.X - destP1.X
		Dim destHeight As Integer = destP3.Y - destP1.Y
		Dim lineAngle As Double = SdoTools.GetLineAngle(New SdoPoint(destP1), New SdoPoint(destP2))
		' For a slanted top edge the axis differences no longer give the sides, so width and
		' height become the lengths of the two edges that start at destP1.
		If lineAngle <> 0.0 Then
			destWidth = SdoTools.GetPointDistance(New SdoPoint(destP1), New SdoPoint(destP2))
			destHeight = SdoTools.GetPointDistance(New SdoPoint(destP1), New SdoPoint(destP3))
		End If

		' For example, a 2048-pixel-wide picture drawn 1024 pixels wide gives scaleX 0.5; only
		' scaleX decides between the enlarging and reducing modes below.
		Dim scaleX As Double = destWidth / Me.Width
		Dim scaleY As Double = destHeight / Me.Height
		' Read before ResetTransform, so the clip is in the same untransformed coordinates as the
		' tile corners it is compared with below.
		Dim clipArea As RectangleF = g.VisibleClipBounds
		Dim clipRect As Rectangle = New Rectangle(clipArea.X, clipArea.Y, clipArea.Width, clipArea.Height)
		Dim outInterpolationMode As InterpolationMode = g.InterpolationMode
		Dim outPixelOffsetMode As PixelOffsetMode = g.PixelOffsetMode
		If imageZoomQuality IsNot Nothing Then
			If scaleX >= 1.0 Then
				g.InterpolationMode = imageZoomQuality.InInterpolationMode
				g.PixelOffsetMode = imageZoomQuality.InPixelOffsetMode
			Else
				g.InterpolationMode = imageZoomQuality.OutInterpolationMode
				g.PixelOffsetMode = imageZoomQuality.OutPixelOffsetMode
			End If
		End If
		' Mono difference: libgdiplus draws an image to three points without the world transform
		' (a print page placed by TranslateTransform), so each tile's points are mapped and drawn untransformed.
		Dim transform As Matrix = g.Transform
		g.ResetTransform()
		For Each divideImage1 As SdoDivideImageItem In Me.Items
			' Both ends come from scaled absolute positions rather than a scaled width, so after
			' rounding a tile ends where the next one starts. With scaleX 0.5, a tile at OffsetX
			' 1024 with viewport width 1024 spans 512 to 1024.
			Dim originalScaledOffsetX1 As Integer = CInt(divideImage1.OffsetX * scaleX)
			Dim originalScaledOffsetX2 As Integer = CInt((divideImage1.OffsetX + divideImage1.Viewport.Width) * scaleX)
			Dim originalScaledOffsetY1 As Integer = CInt(divideImage1.OffsetY * scaleY)
			Dim originalScaledOffsetY2 As Integer = CInt((divideImage1.OffsetY + divideImage1.Viewport.Height) * scaleY)
			Dim resultImageOrigin As Point = New Point(destP1.X + originalScaledOffsetX1, destP1.Y + originalScaledOffsetY1)
			Dim resultImageEnd As Point = New Point(destP1.X + originalScaledOffsetX2, destP1.Y + originalScaledOffsetY2)
			Dim resultImageP3 As Point = New Point(resultImageOrigin.X, resultImageEnd.Y)
			Dim resultImageP4 As Point = New Point(resultImageEnd.X, resultImageOrigin.Y)
			Dim tmp1 As Point = resultImageOrigin
			Dim tmp2 As Point = resultImageEnd
			' Rotates the four corners about destP1 by the top edge's angle. tmp1 and tmp2 then
			' take the smallest and largest X and Y among them, a box around the rotated tile used
			' only for the clip test.
			If lineAngle <> 0.0 Then
				Dim p1 As SdoPoint = New SdoPoint(resultImageOrigin)
				Dim about As SdoPoint = New SdoPoint(destP1)
				Dim newP1 As SdoPoint = SdoTools.GetRotationPoint(p1, about, lineAngle)
				resultImageOrigin.X = newP1.X
				resultImageOrigin.Y = newP1.Y
				p1 = New SdoPoint(resultImageEnd)
				newP1 = SdoTools.GetRotationPoint(p1, about, lineAngle)
				resultImageEnd.X = newP1.X
				resultImageEnd.Y = newP1.Y
				p1 = New SdoPoint(resultImageP3)
				newP1 = SdoTools.GetRotationPoint(p1, about, lineAngle)
				resultImageP3.X = newP1.X
				resultImageP3.Y = newP1.Y
				p1 = New SdoPoint(resultImageP4)
				newP1 = SdoTools.GetRotationPoint(p1, about, lineAngle)
				resultImageP4.X = newP1.X
				resultImageP4.Y = newP1.Y
				tmp1 = resultImageOrigin
				tmp2 = resultImageOrigin
				If resultImageEnd.X < tmp1.X Then
					tmp1.X = resultImageEnd.X
				End If
				If resultImageP3.X < tmp1.X Then
					tmp1.X = resultImageP3.X
				End If
				If resultImageP4.X < tmp1.X Then
					tmp1.X = resultImageP4.X
				End If
				If resultImageEnd.X > tmp2.X Then
					tmp2.X = resultImageEnd.X
				End If
				If resultImageP3.X > tmp2.X Then
					tmp2.X = resultImageP3.X
				End If
				If resultImageP4.X > tmp2.X Then
					tmp2.X = resultImageP4.X
				End If
				If resultImageEnd.Y < tmp1.Y Then
					tmp1.Y = resultImageEnd.Y
				End If
				If resultImageP3.Y < tmp1.Y Then
					tmp1.Y = resultImageP3.Y
				End If
				If resultImageP4.Y < tmp1.Y Then
					tmp1.Y = resultImageP4.Y
				End If
				If resultImageEnd.Y > tmp2.Y Then
					tmp2.Y = resultImageEnd.Y
				End If
				If resultImageP3.Y > tmp2.Y Then
					tmp2.Y = resultImageP3.Y
				End If
				If resultImageP4.Y > tmp2.Y Then
					tmp2.Y = resultImageP4.Y
				End If
			End If
			' Skips tiles whose box lies wholly outside the visible clip; a box that only touches
			' the clip edge is still drawn.
			If Not tmp1.X > clipRect.Right AndAlso Not tmp2.X < clipRect.Left AndAlso Not tmp1.Y > clipRect.Bottom AndAlso Not tmp2.Y < clipRect.Top Then
				Dim resultImagePs As Point() = {resultImageOrigin, resultImageP4, resultImageP3}
				' Maps the points only after the clip test, because that test works in
				' untransformed coordinates while drawing now runs with no transform.
				transform.TransformPoints(resultImagePs)
				Try
					If imageAttr Is Nothing Then
						g.DrawImage(divideImage1.ImageInfo.Image, resultImagePs, divideImage1.Viewport, GraphicsUnit.Pixel)
					Else
						g.DrawImage(divideImage1.ImageInfo.Image, resultImagePs, divideImage1.Viewport, GraphicsUnit.Pixel, imageAttr)
					End If
				Catch ex As Exception
				End Try
			End If
		Next
		' Puts back the world transform removed before the loop, so later drawing on g is placed
		' as before.
		g.Transform = transform
		If imageZoomQuality IsNot Nothing Then
			g.InterpolationMode = outInterpolationMode
			g.PixelOffsetMode = outPixelOffsetMode
		End If
	End Sub

	''' <summary>
	''' Width and Height go onto the element the caller has opened, followed by an Items element
	''' with one Item per tile; each tile's image is written as a file in args.DataSubFolderPath.
	''' </summary>
	Public Sub WriteXml(ByVal writer As XmlWriter, ByVal args As SdoWriteXmlIOArgs, ByVal imageName As String)
		XmlTools.WriteAttribute(writer, "Width", Me.Width)
		XmlTools.WriteAttribute(writer, "Height", Me.Height)
		writer.WriteStartElement("Items")
		Dim imageIndex As Integer = 1
		For Each divideImage As SdoDivideImageItem In Me.Items
			writer.WriteStartElement("Item")
			XmlTools.WriteAttribute(writer, "OffsetX", divideImage.OffsetX)
			XmlTools.WriteAttribute(writer, "OffsetY", divideImage.OffsetY)
			XmlTools.WriteAttribute(writer, "ViewportX", divideImage.Viewport.X)
			XmlTools.WriteAttribute(writer, "ViewportY", divideImage.Viewport.Y)
			XmlTools.WriteAttribute(writer, "ViewportWidth", divideImage.Viewport.Width)
			XmlTools.WriteAttribute(writer, "ViewportHeight", divideImage.Viewport.Height)
			If Not Directory.Exists(args.DataSubFolderPath) Then
				Directory.CreateDirectory(args.DataSubFolderPath)
			End If
			Dim imageFileName As String = Nothing
			Dim imageFilePath As String = Nothing
			' Searches for a free name imageName_N, skipping existing files so that none is
			' overwritten. N also steps on after each item: if pic_1.png exists, the first tile
			' gets pic_2.png and the next search starts at 3. The extension is .emf only when the
			' whole object is one metafile.
			Do
				imageFileName = imageName & "_" & imageIndex.ToString() & If(Me.IsMetaFile(), ".emf", ".png")
				imageFilePath = Path.Combine(args.DataSubFolderPath, imageFileName)
				Dim ret As Boolean = False
				Try
					ret = File.Exists(imageFilePath)
				Catch ex As Exception
				End Try
				If ret = False Then
					Exit Do
				End If
				If imageIndex >= Integer.MaxValue Then
					imageFilePath = Nothing
					Exit Do
				End If
				imageIndex += 1
			Loop
			' When no free name was found, the Item keeps its geometry but gets no ImageFileName
			' and no file.
			If imageFilePath IsNot Nothing Then
				XmlTools.WriteAttribute(writer, "ImageFileName", imageFileName)
				File.WriteAllBytes(imageFilePath, divideImage.ImageInfo.ToImageBytes())
			End If
			writer.WriteEndElement()
			imageIndex += 1
		Next
		writer.WriteEndElement()
	End Sub

	''' <summary>
	''' 从Xml节点加载
	''' </summary>
	''' <param name="parent"></param>
	''' <param name="args"></param>
	''' <returns></returns>
	Public Shared Function FromXml(ByVal parent As Xml.XmlElement, ByVal args As SdoReadXmlIOArgs) As SdoDivideImage
		' Reads only Item children of Items; every child must be an element node, since the loop
		' casts each one to XmlElement.
		Dim divideImage As SdoDivideImage = New SdoDivideImage(XmlTools.GetAttributeValueInteger(parent, "Width"), XmlTools.GetAttributeValueInteger(parent, "Height"))
		divideImage.Items.Clear()
		If XmlTools.ContainsChildElement(parent, "Items") Then
			For Each pNode As XmlElement In parent("Items")
				If pNode.Name = "Item" Then
					Dim offsetX As Integer = XmlTools.GetAttributeValueInteger(pNode, "OffsetX")
					Dim offsetY As Integer = XmlTools.GetAttributeValueInteger(pNode, "OffsetY")
					Dim viewport As System.Drawing.Rectangle = New System.Drawing.Rectangle(0, 0, 0, 0)
					viewport.X = XmlTools.GetAttributeValueInteger(pNode, "ViewportX")
					viewport.Y = XmlTools.GetAttributeValueInteger(pNode, "ViewportY")
					viewport.Width = XmlTools.GetAttributeValueInteger(pNode, "ViewportWidth")
					viewport.Height = XmlTools.GetAttributeValueInteger(pNode, "ViewportHeight")
					Dim imageFileName As String = XmlTools.GetAttributeValueString(pNode, "ImageFileName")
					Dim itemImageInfo As SdoImageInfo = Nothing
					' With args, the tile bitmap is read from its file inside the data folder;
					' without them, a blank bitmap the size of the viewport takes its place so the
					' geometry is still kept.
					If args IsNot Nothing Then
						itemImageInfo = SdoImageInfo.FromFile(GetDataFilePath(args.DataSubFolderPath, imageFileName))
					Else
						itemImageInfo = SdoImageInfo.FromImage(New Bitmap(viewport.Width, viewport.Height))
					End If
					divideImage.Items.Add(New SdoDivideImageItem(offsetX, offsetY, itemImageInfo, viewport))
				End If
			Next
		End If
		Return divideImage
	End Function

	''' <summary>
	''' Resolves fileName against folderPath and throws unless the full path lies inside that
	''' folder, compared without regard to case; an empty folderPath means the current directory. A
	''' name such as ..\x.png, or an absolute path elsewhere, fails.
	''' </summary>
	Private Shared Function GetDataFilePath(ByVal folderPath As String, ByVal fileName As String) As String
		Dim combinedPath As String = System.IO.Path.Combine(folderPath, fileName)
		Dim basePath As String = System.IO.Path.GetFullPath(If(folderPath = String.Empty, ".", folderPath))
		Dim filePath As String = System.IO.Path.GetFullPath(combinedPath)
		Dim prefix As String = basePath.TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar) & System.IO.Path.DirectorySeparatorChar
		If Not filePath.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then
			Throw New InvalidDataException("Image file name is outside the data folder: " & fileName)
		End If
		Return filePath
	End Function

	''' <summary>
	''' 序列化
	''' </summary>
	''' <param name="source"></param>
	''' <returns></returns>
	Public Shared Function Serialize(ByVal source As SdoDivideImage) As Byte()
		' Writes the item count, Width and Height as 4-byte integers in BitConverter's byte order,
		' then each item's own bytes; a Nothing source gives Nothing rather than an empty array.
		Dim bytes As Byte() = Nothing
		If source IsNot Nothing Then
			Dim tempBytes As List(Of Byte) = New List(Of Byte)
			tempBytes.AddRange(BitConverter.GetBytes(source.Items.Count))
			tempBytes.AddRange(BitConverter.GetBytes(source.Width))
			tempBytes.AddRange(BitConverter.GetBytes(source.Height))
			For Each divideImage As SdoDivideImageItem In source.Items
				tempBytes.AddRange(SdoDivideImageItem.Serialize(divideImage))
			Next
			bytes = tempBytes.ToArray()
		End If
		Return bytes
	End Function

	''' <summary>
	''' 反序列化
	''' </summary>
	''' <param name="bytes"></param>
	''' <returns></returns>
	Public Shared Function Deserialize(ByVal bytes() As Byte, ByRef startIndex As Integer) As SdoDivideImage
		' Reads the fields in the order Serialize writes them, all through the caller's
		' startIndex; items read as Nothing are skipped, so Items can hold fewer than itemCount.
		Dim divideImage As SdoDivideImage = Nothing
		If bytes IsNot Nothing Then
			Dim itemCount As Integer = SerializeTools.ToInteger(bytes, startIndex)
			Dim imageWidth As Integer = SerializeTools.ToInteger(bytes, startIndex)
			Dim imageHeight As Integer = SerializeTools.ToInteger(bytes, startIndex)
			' A count of zero or less returns Nothing after reading width and height.
			If itemCount > 0 Then
				divideImage = New SdoDivideImage(imageWidth, imageHeight)
				For i As Integer = 0 To itemCount - 1
					Dim item1 As SdoDivideImageItem = SdoDivideImageItem.Deserialize(bytes, startIndex)
					If item1 IsNot Nothing Then
						divideImage.Items.Add(item1)
					End If
				Next
			End If
		End If
		Return divideImage
	End Function

	''' <summary>
	''' 从图像对象进行创建
	''' </summary>
	''' <param name="image"></param>
	''' <returns></returns>
	Public Shared Function FromImage(ByVal image As Image) As SdoDivideImage
		' The tiles are cut from a redrawn copy of image, so the wrapper can be disposed before
		' returning.
		Dim sii As SdoImageInfo = New SdoImageInfo(image)
		Dim result As SdoDivideImage = SdoDivideImage.FromImageInfo(sii)
		sii.Dispose()
		Return result
	End Function

	Public Shared Function FromImageInfo(ByVal sourceImageInfo As SdoImageInfo) As SdoDivideImage
		Return SdoDivideImage.FromImageInfo(sourceImageInfo, Nothing)
	End Function

	''' <summary>
	''' On failure, returns Nothing with the exception in retException, after disposing any tile
	''' images made so far.
	''' </summary>
	Public Shared Function FromImageInfo(ByVal sourceImageInfo As SdoImageInfo, ByRef retException As Exception) As SdoDivideImage
		Dim result As SdoDivideImage = New SdoDivideImage(sourceImageInfo.Width, sourceImageInfo.Height)
		retException = Nothing
		Dim workBitmap As Bitmap = Nothing
		Dim g As Graphics = Nothing
		Try
			Dim sourceBitmap As Bitmap = TryCast(sourceImageInfo.Image, Bitmap)
			If sourceBitmap IsNot Nothing Then
				' Redraws the source at its own pixel size onto a new 96-DPI bitmap; passing the
				' size to DrawImage keeps the copy one-to-one whatever resolution the source has.
				workBitmap = New Bitmap(sourceBitmap.Width, sourceBitmap.Height)
				workBitmap.SetResolution(96, 96)
				g = Graphics.FromImage(workBitmap)
				g.DrawImage(sourceBitmap, 0, 0, workBitmap.Width, workBitmap.Height)
				g.Dispose()
				' Rows and columns step by the tile size and the last ones take what remains; a
				' zero width or height yields no tiles.
				For y As Integer = 0 To result.Height - 1 Step _divideImageHeightPixel
					Dim realityDivideImageHeight As Integer = _divideImageHeightPixel
					If result.Height - y < realityDivideImageHeight Then
						realityDivideImageHeight = result.Height - y
					End If
					For x As Integer = 0 To result.Width - 1 Step _divideImageWidthPixel
						Dim realityDivideImageWidth As Integer = _divideImageWidthPixel
						If result.Width - x < realityDivideImageWidth Then
							realityDivideImageWidth = result.Width - x
						End If
						Dim dstViewport As Rectangle = New Rectangle(_divideImageMarginPixel, _divideImageMarginPixel, realityDivideImageWidth, realityDivideImageHeight)
						' The source rectangle grows by the margin on each side and is clipped to
						' the picture, shifting the viewport by what is cut at the left or top. In
						' a 2500-pixel-square picture, tile (1024, 1024) copies (1016, 1016, 1040,
						' 1040) with viewport (8, 8, 1024, 1024), and tile (2048, 0) copies (2040,
						' 0, 460, 1032) with viewport (8, 0, 452, 1024).
						Dim srcRect As Rectangle = New Rectangle(x - _divideImageMarginPixel, y - _divideImageMarginPixel, realityDivideImageWidth + _divideImageMarginPixel * 2, realityDivideImageHeight + _divideImageMarginPixel * 2)
						If srcRect.X < 0 Then
							srcRect.Width += srcRect.X
							dstViewport.X += srcRect.X
							srcRect.X = 0
						End If
						If srcRect.Y < 0 Then
							srcRect.Height += srcRect.Y
							dstViewport.Y += srcRect.Y
							srcRect.Y = 0
						End If
						If srcRect.X + srcRect.Width > result.Width Then
							srcRect.Width += result.Width - (srcRect.X + srcRect.Width)
						End If
						If srcRect.Y + srcRect.Height > result.Height Then
							srcRect.Height += result.Height - (srcRect.Y + srcRect.Height)
						End If
						' libgdiplus draws the whole tile, squeezed, when the viewport spans it in one direction
						' only (a picture one tile wide or high): such a tile is cut to its viewport.
						If (srcRect.Width = dstViewport.Width) Xor (srcRect.Height = dstViewport.Height) Then
							srcRect = New Rectangle(x, y, realityDivideImageWidth, realityDivideImageHeight)
							dstViewport.Location = Point.Empty
						End If
						' Gives each tile its own copy of the pixels, so the working bitmap can be
						' disposed after the loop.
						Dim dstImage As Bitmap = workBitmap.Clone(srcRect, workBitmap.PixelFormat)
						result.Items.Add(New SdoDivideImageItem(x, y, New SdoImageInfo(dstImage, Nothing), dstViewport))
					Next
				Next
				workBitmap.Dispose()
			Else
				' Rebuilds any image that is not a Bitmap from its file bytes as one item covering
				' the whole image.
				Dim img As Image = SdoImageInfo.CreateImage(sourceImageInfo.FileBytes)
				Dim srcImageInfo As SdoImageInfo = New SdoImageInfo(img, sourceImageInfo.FileBytes)
				result.Items.Add(New SdoDivideImageItem(0, 0, srcImageInfo))
			End If
		Catch e As Exception
			retException = e
			If g IsNot Nothing Then g.Dispose()
			If workBitmap IsNot Nothing Then workBitmap.Dispose()
			For Each divideImage1 As SdoDivideImageItem In result.Items
				If divideImage1.ImageInfo IsNot Nothing AndAlso divideImage1.ImageInfo.Image IsNot Nothing Then divideImage1.ImageInfo.Image.Dispose()
			Next
			result = Nothing
		End Try
		Return result
	End Function
End Class

<Serializable> _
Public Class ImageZoomQuality
	''' <summary>
	''' The In modes apply when DrawImage enlarges or keeps the horizontal size (scaleX of 1 or
	''' more); the Out modes apply when it reduces.
	''' </summary>
	Public InInterpolationMode As InterpolationMode = InterpolationMode.NearestNeighbor
	Public InPixelOffsetMode As PixelOffsetMode = PixelOffsetMode.Half

	Public OutInterpolationMode As InterpolationMode = InterpolationMode.Low
	Public OutPixelOffsetMode As PixelOffsetMode = PixelOffsetMode.Default

	Public Sub New()
	End Sub

	Public Sub New(ByVal inInterpolationMode As InterpolationMode, ByVal inPixelOffsetMode As PixelOffsetMode, ByVal outInterpolationMode As InterpolationMode, ByVal outPixelOffsetMode As PixelOffsetMode)
		Me.InInterpolationMode = inInterpolationMode
		Me.InPixelOffsetMode = inPixelOffsetMode
		Me.OutInterpolationMode = outInterpolationMode
		Me.OutPixelOffsetMode = outPixelOffsetMode
	End Sub

	Public Sub New(ByVal sourceItem As ImageZoomQuality)
		Me.New(sourceItem.InInterpolationMode, sourceItem.InPixelOffsetMode, sourceItem.OutInterpolationMode, sourceItem.OutPixelOffsetMode)
	End Sub
End Class
