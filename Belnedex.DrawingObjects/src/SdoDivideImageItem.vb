' Describes one tile: where its viewport sits in the full picture, the image holding its pixels,
' and which rectangle of that image is the tile's own area. SdoDivideImage creates, draws, saves
' and reads these items. Serialize and Deserialize handle the fields in a fixed order, led by a
' flag that marks a missing item.
Imports System.Drawing

Imports Belnedex.DrawingObjects.Utilities

<[Serializable]> _
Public Class SdoDivideImageItem
	Implements IDisposable

	''' <summary>
	''' Position of the viewport's upper-left pixel in the full picture, in picture pixels.
	''' </summary>
	Public OffsetX As Integer = 0

	Public OffsetY As Integer = 0

	''' <summary>
	''' Area of ImageInfo's image that belongs to this tile; SdoDivideImage draws only this area, so
	''' a copied margin around it never shows.
	''' </summary>
	Public Viewport As Rectangle = New Rectangle()

	Public ImageInfo As SdoImageInfo = Nothing

	Private _isDisposed As Boolean = False

	''' <summary>
	''' 构造函数
	''' </summary>
	''' <remarks></remarks>
	Public Sub New(ByVal offsetX As Integer, ByVal offsetY As Integer, ByVal imageInfo As SdoImageInfo)
		' The viewport covers the whole image, so imageInfo must not be Nothing.
		Me.New(offsetX, offsetY, imageInfo, New Rectangle(0, 0, imageInfo.Width, imageInfo.Height))
	End Sub

	''' <summary>
	''' 构造函数
	''' </summary>
	''' <remarks></remarks>
	Public Sub New(ByVal offsetX As Integer, ByVal offsetY As Integer, ByVal imageInfo As SdoImageInfo, ByVal viewport As Rectangle)
		Me.OffsetX = offsetX
		Me.OffsetY = offsetY
		Me.ImageInfo = imageInfo
		Me.Viewport = viewport
	End Sub

	''' <summary>
	''' 析构
	''' </summary>
	''' <param name="disposing"></param>
	''' <remarks></remarks>
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' Drops only the reference to ImageInfo, once.
		If Not Me._isDisposed Then
			Me.ImageInfo = Nothing
			Me._isDisposed = True
		End If
	End Sub

	''' <summary>
	''' 析构
	''' </summary>
	''' <remarks></remarks>
	Public Sub Dispose() Implements IDisposable.Dispose
		Me.Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

	''' <summary>
	''' 导入
	''' </summary>
	''' <param name="source"></param>
	''' <remarks></remarks>
	Public Sub Import(ByVal source As SdoDivideImageItem)
		' Shares source's ImageInfo instead of copying it.
		Me.OffsetX = source.OffsetX
		Me.OffsetY = source.OffsetY
		Me.ImageInfo = source.ImageInfo
		Me.Viewport = source.Viewport
	End Sub

	''' <summary>
	''' 序列化
	''' </summary>
	''' <param name="source"></param>
	''' <returns></returns>
	Public Shared Function Serialize(ByVal source As SdoDivideImageItem) As Byte()
		' A Nothing item is written as a single False flag; otherwise True, then the offsets, the
		' image's bytes and the four viewport values, which Deserialize reads in that same order.
		Dim bytes As List(Of Byte) = New List(Of Byte)
		If source Is Nothing Then
			bytes.AddRange(BitConverter.GetBytes(False))
		Else
			bytes.AddRange(BitConverter.GetBytes(True))
			bytes.AddRange(BitConverter.GetBytes(source.OffsetX))
			bytes.AddRange(BitConverter.GetBytes(source.OffsetY))
			bytes.AddRange(SdoImageInfo.Serialize(source.ImageInfo))
			bytes.AddRange(BitConverter.GetBytes(source.Viewport.X))
			bytes.AddRange(BitConverter.GetBytes(source.Viewport.Y))
			bytes.AddRange(BitConverter.GetBytes(source.Viewport.Width))
			bytes.AddRange(BitConverter.GetBytes(source.Viewport.Height))
		End If
		Return bytes.ToArray()
	End Function

	''' <summary>
	''' 反序列化
	''' </summary>
	''' <param name="bytes"></param>
	''' <returns></returns>
	Public Shared Function Deserialize(ByVal bytes() As Byte, ByRef startIndex As Integer) As SdoDivideImageItem
		Dim divideImageItem As SdoDivideImageItem = Nothing
		' A False flag returns Nothing after only the flag is read.
		If SerializeTools.ToBoolean(bytes, startIndex) Then
			Dim itemOffsetX As Integer = SerializeTools.ToInteger(bytes, startIndex)
			Dim itemOffsetY As Integer = SerializeTools.ToInteger(bytes, startIndex)
			Dim itemImageInfo As SdoImageInfo = SdoImageInfo.Deserialize(bytes, startIndex)
			Dim viewportX As Integer = SerializeTools.ToInteger(bytes, startIndex)
			Dim viewportY As Integer = SerializeTools.ToInteger(bytes, startIndex)
			Dim viewportWidth As Integer = SerializeTools.ToInteger(bytes, startIndex)
			Dim viewportHeight As Integer = SerializeTools.ToInteger(bytes, startIndex)
			Dim itemViewport As Rectangle = New Rectangle(viewportX, viewportY, viewportWidth, viewportHeight)
			divideImageItem = New SdoDivideImageItem(itemOffsetX, itemOffsetY, itemImageInfo, itemViewport)
		End If
		Return divideImageItem
	End Function
End Class
