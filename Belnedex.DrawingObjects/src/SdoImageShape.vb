' Shows either a single Image or a DivideImage inside the shape's rectangle, with flags for
' horizontal and vertical flips. RefreshBefore keeps WorkDatas as the four rectangle corners. The
' DrawImage overloads turn those corners, through the flip flags, into the three destination
' points that GDI+ DrawImage takes, and pick the interpolation settings by zoom ratio. The images
' and flags move through Import, binary Serialize and Deserialize (PNG bytes for the clipboard,
' objects otherwise), and XML. In XML, images are stored as files in a data subfolder and shared
' through the args dictionaries, so an image used by several shapes is written or read once per
' pass.
Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports Belnedex.DrawingObjects.Utilities

''' <summary>
''' イメージシェイプクラスです。
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoImageShape
    Inherits SdoShape

    ''' <summary>
    ''' SdoImageShapeオブジェクトを初期化します。
    ''' </summary>
    ''' <param name="ownerCollection">所有元のシェイプコレクション</param>
    ''' <param name="key">シェイプキー</param>
    ''' <param name="layerKey">レイヤーキー</param>
    ''' <remarks></remarks>
    Public Sub New(ownerCollection As SdoShapeCollection, _
                   key As Integer, layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
        ' An image shape starts with neither outline nor fill.
        Me.LineDraw = False
        Me.FillDraw = False
    End Sub

    ''' <summary>
    ''' オブジェクトを廃棄します。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Dispose only drops the image references. The _isDisposed flag makes the base Dispose run
        ' once.
        If Not _isDisposed Then
            _image = Nothing
            _divideImage = Nothing

            _isDisposed = True
            MyBase.Dispose(disposing)
        End If
    End Sub

    Public Overrides ReadOnly Property ShapeType As SdoShapeTypes
        Get
            Return SdoShapeTypes.イメージ
        End Get
    End Property

    Public Overrides ReadOnly Property ShapeDimension As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元2
        End Get
    End Property

    ''' <summary>
    ''' 有効イメージがあるか確認します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function IsImage() As Boolean
        ' This is True when either kind of image is set.
        Dim result As Boolean = False

        If Me.Image IsNot Nothing Then
            result = True
        ElseIf Me.DivideImage IsNot Nothing Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' イメージの幅を取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property ImageWidth() As Integer
        Get
            ' The width comes from Image if it is set, otherwise from DivideImage, otherwise 0.
            ' ImageHeight follows the same order.
            Dim result As Integer = 0

            If Me.Image IsNot Nothing Then
                result = Me.Image.Width
            ElseIf Me.DivideImage IsNot Nothing Then
                result = Me.DivideImage.Width
            End If

            Return result
        End Get
    End Property

    ''' <summary>
    ''' イメージの高さを取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property ImageHeight() As Integer
        Get
            Dim result As Integer = 0

            If Me.Image IsNot Nothing Then
                result = Me.Image.Height
            ElseIf Me.DivideImage IsNot Nothing Then
                result = Me.DivideImage.Height
            End If

            Return result
        End Get
    End Property

    ''' <summary>
    ''' イメージを取得または設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property Image() As System.Drawing.Image
        Get
            Return _image
        End Get
        Set(ByVal value As System.Drawing.Image)
            _image = value
        End Set
    End Property
    Private _image As System.Drawing.Image = Nothing

    ''' <summary>
    ''' 分割イメージを取得または設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property DivideImage() As SdoDivideImage
        Get
            Return _divideImage
        End Get
        Set(ByVal value As SdoDivideImage)
            _divideImage = value
        End Set
    End Property
    Private _divideImage As SdoDivideImage = Nothing

    ''' <summary>
    ''' イメージの左右反転しているか確定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property IsReverseHorizon() As Boolean
        Get
            Return _isReverseHorizon
        End Get
    End Property

    ''' <summary>
    ''' The flip flags are toggled by the Reverse methods, read by DrawImage to choose the corner
    ''' order, and saved by both Serialize and the XML writer.
    ''' </summary>
    Private _isReverseHorizon As Boolean = False

    ''' <summary>
    ''' イメージの上下反転しているか確定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property IsReverseVertical() As Boolean
        Get
            Return _isReverseVertical
        End Get
    End Property

    Private _isReverseVertical As Boolean = False

    ''' <summary>
    ''' シェイプを左右反転します。
    ''' </summary>
    ''' <param name="pinX"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ReverseHorizon(pinX As Double, Optional ignoreSync As Boolean = False)
        ' The base call flips the geometry. The flag toggles, so two flips cancel out.
        MyBase.ReverseHorizon(pinX, ignoreSync)

        _isReverseHorizon = Not _isReverseHorizon
    End Sub

    ''' <summary>
    ''' シェイプを上下反転します。
    ''' </summary>
    ''' <param name="pinY"></param>
    ''' <remarks></remarks>
    Public Overrides Sub ReverseVertical(pinY As Double, Optional ignoreSync As Boolean = False)
        MyBase.ReverseVertical(pinY, ignoreSync)

        _isReverseVertical = Not _isReverseVertical
    End Sub

    ''' <summary>
    ''' 指定されたシェイプのプロパティを取込ます。
    ''' </summary>
    ''' <param name="sourceItem">取込元シェイプ</param>
    ''' <remarks></remarks>
    Public Overrides Sub [Import](sourceItem As SdoShape)
        'システムが管理するプロパティの取込
        Dim source As SdoImageShape = TryCast(sourceItem, SdoImageShape)

        ' Assignment shares the image objects with the source rather than duplicating them. A
        ' source that is not an image shape gets only the base import.
        If source IsNot Nothing Then
            _image = source._image
            _divideImage = source._divideImage

            _isReverseHorizon = source._isReverseHorizon
            _isReverseVertical = source._isReverseVertical
        End If

        MyBase.Import(sourceItem)
    End Sub

    ''' <summary>
    ''' シリアライズオブジェクトを返します。
    ''' </summary>
    ''' <param name="isClipboardCopy">クリップボードコピー用データを作成するとき、true。</param>
    ''' <returns></returns>
    ''' <remarks>SdoShape、コレクション管理データ以外のシリアライズオブジェクトが作成されます。</remarks>
    Public Overrides Function Serialize(isClipboardCopy As Boolean) As SdoSerializeData
        Dim datas As SdoSerializeData = MyBase.Serialize(isClipboardCopy)

        ' Clipboard data holds PNG bytes and the SdoDivideImage.Serialize output. Otherwise the
        ' objects themselves are stored. Deserialize accepts either form.
        If isClipboardCopy Then
            datas.Add("Image", SdoImageInfo.ToPngImageBytes(Me.Image))
        Else
            datas.AddObject("Image", Me.Image)
        End If

        If isClipboardCopy Then
            datas.Add("DivideImage", SdoDivideImage.Serialize(Me.DivideImage))
        Else
            datas.AddObject("DivideImage", Me.DivideImage)
        End If

        ' The flags are stored as bytes and read back with BitConverter.ToBoolean.
        datas.Add("IsReverseHorizon", Utilities.SerializeTools.ToBytes(_isReverseHorizon))
        datas.Add("IsReverseVertical", Utilities.SerializeTools.ToBytes(_isReverseVertical))

        Return datas
    End Function

    ''' <summary>
    ''' シリアライズオブジェクトからプロパティ値を復元します。
    ''' </summary>
    ''' <param name="datas">シリアライズオブジェクト</param>
    ''' <remarks></remarks>
    Protected Overrides Sub Deserialize(datas As SdoSerializeData)
        MyBase.Deserialize(datas)

        ' The entry may be an Image object or PNG bytes. If it is neither, Image keeps its current
        ' value.
        Dim imageData As Object = datas("Image")
        Dim img As System.Drawing.Image = TryCast(imageData, System.Drawing.Image)
        Dim imageBytes() As Byte

        If img IsNot Nothing Then
            Me.Image = img
        Else
            imageBytes = TryCast(imageData, Byte())
            If imageBytes IsNot Nothing Then
                Me.Image = SdoImageInfo.CreateImage(imageBytes)
            End If
        End If

        Dim divideImageData As Object = datas("DivideImage")
        Dim divImage As SdoDivideImage = TryCast(divideImageData, SdoDivideImage)

        If divImage IsNot Nothing Then
            Me.DivideImage = divImage
        Else
            Dim divideImageBytes() As Byte = TryCast(divideImageData, Byte())
            If divideImageBytes IsNot Nothing Then
                ' The divide image bytes are decoded starting from offset 0.
                Dim index As Integer = 0
                Me.DivideImage = SdoDivideImage.Deserialize(divideImageBytes, index)
            End If
        End If

        ' A missing or empty byte array leaves the flag as it is.
        Dim reverseHorizonBytes() As Byte = TryCast(datas("IsReverseHorizon"), Byte())
        If reverseHorizonBytes IsNot Nothing AndAlso reverseHorizonBytes.Length > 0 Then
            _isReverseHorizon = BitConverter.ToBoolean(reverseHorizonBytes, 0)
        End If

        Dim reverseVerticalBytes() As Byte = TryCast(datas("IsReverseVertical"), Byte())
        If reverseVerticalBytes IsNot Nothing AndAlso reverseVerticalBytes.Length > 0 Then
            _isReverseVertical = BitConverter.ToBoolean(reverseVerticalBytes, 0)
        End If
    End Sub

    ''' <summary>
    ''' シェイプを作画します。
    ''' </summary>
    ''' <param name="shape">対象のシェイプ</param>
    ''' <param name="d">シェイプ作画への入力値</param>
    ''' <remarks></remarks>
    Public Overrides Sub StandardDrawShape(shape As SdoShape, d As SdoShapeDrawArgs)
        Dim device As SdoDevice = d.Device
        Dim imageShape As SdoImageShape = TryCast(shape, SdoImageShape)

        If imageShape IsNot Nothing Then
            'ライン
            If imageShape.LineDraw Then
                Dim pen As SdoDrawPen = imageShape.CreateDrawPen(d)

                ' Corners 0 and 2 are opposite corners of the rectangle written by RefreshBefore.
                ' The rotated branch draws each edge and then closes from the last point back to
                ' the first.
                If imageShape.Angle = 0 Then
                    device.DrawRectangle(pen.Pen, imageShape.WorkDatas.Item(0), imageShape.WorkDatas.Item(2))
                Else
                    If imageShape.WorkDatas.Count > 0 Then
                        For i As Integer = 0 To imageShape.WorkDatas.Count - 2
                            device.DrawLine(pen.Pen, imageShape.WorkDatas.Item(i), imageShape.WorkDatas.Item(i + 1))
                        Next
                        device.DrawLine(pen.Pen, imageShape.WorkDatas.Item(imageShape.WorkDatas.Count - 1), imageShape.WorkDatas.Item(0))
                    End If
                End If

                pen.Dispose()
            End If

            If imageShape.IsImage = True Then
                Dim pen As Pen = Nothing
                Dim attr As ImageAttributes = Nothing

                ' Monochrome output draws the image through a grayscale matrix. Otherwise, a
                ' non-empty shape colour, or failing that the layer's draw colour, creates a pen,
                ' and then only the outline is drawn in that colour instead of the image.
                If d.Monochrome Then
                    attr = New ImageAttributes
                    attr.SetColorMatrix(SdoTools.CreateGrayScaleImageColorMatrix())
                Else
                    If Not SdoTools.IsColorEmpty(d.ShapeColor) Then
                        pen = New Pen(d.ShapeColor, 0)
                    Else
                        Dim layer As SdoLayer = imageShape.Layer
                        If layer IsNot Nothing AndAlso Not SdoTools.IsColorEmpty(layer.DrawColor) Then
                            pen = New Pen(layer.DrawColor, 0)
                        End If
                    End If
                End If

                If pen Is Nothing Then
                    ' On this path DivideImage is drawn in preference to Image.
                    If imageShape.DivideImage IsNot Nothing Then
                        imageShape.DivideImage.DrawImage(device, imageShape.WorkDatas, d.ImageZoomQuality, attr)
                    Else
                        imageShape.DrawImage(device, imageShape.WorkDatas, d.ImageZoomQuality, attr)
                    End If
                Else
                    'モノクロ作画
                    Dim outline As SdoPointCollection = imageShape.WorkDatas.Clone()
                    ' The first point is appended so that DrawLines draws all four sides. An empty
                    ' collection is drawn unchanged.
                    If outline.Count > 0 Then
                        outline.Add(outline.Item(0))
                    End If
                    device.DrawLines(pen, outline)
                    pen.Dispose()
                End If

                If attr IsNot Nothing Then
                    attr.Dispose()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' イメージの縮小・拡大貨かの比率を取得します。
    ''' </summary>
    ''' <param name="imageWidth">イメージの幅</param>
    ''' <param name="destLeftTopPoint">描点の左上座</param>
    ''' <param name="destRightTopPoint">描点の右上座</param>
    ''' <returns>1:変わらない 1以下：縮小 1以上：拡大</returns>
    ''' <remarks></remarks>
    Protected Shared Function GetImageDrawZoomRatio( _
            imageWidth As Integer, _
            destLeftTopPoint As Point, _
            destRightTopPoint As Point) As Double

        ' The ratio is the device width of the top edge over the image width. A horizontal edge
        ' uses the X difference; a tilted one uses the point distance, truncated by CInt. For
        ' example, a 200-pixel image with lt (10,0) and rt (110,0) gives 100 / 200 = 0.5, a
        ' reduction.
        Dim lt As New SdoPoint(destLeftTopPoint)
        Dim rt As New SdoPoint(destRightTopPoint)
        Dim v As Double = SdoTools.GetLineAngle(lt, rt)
        Dim deviceWidth As Integer = 0

        If v = 0.0! Then
            deviceWidth = (destRightTopPoint.X - destLeftTopPoint.X)
        Else
            deviceWidth = CInt( _
                SdoTools.GetPointDistance(lt, rt))
        End If

        Return CDbl(deviceWidth) / CDbl(imageWidth)
    End Function

    ''' <summary>
    ''' イメージを描画します。
    ''' </summary>
    ''' <param name="device"></param>
    ''' <param name="destP1"></param>
    ''' <param name="destP2"></param>
    ''' <param name="imageZoomQuality"></param>
    ''' <param name="imageAttr"></param>
    ''' <remarks></remarks>
    Public Overloads Sub DrawImage(device As SdoDevice, _
            destP1 As SdoPoint, destP2 As SdoPoint, _
            imageZoomQuality As ImageZoomQuality, _
            imageAttr As ImageAttributes)

        ' The four device corners are built from two opposite world points, named as the variables
        ' state.
        Dim leftTop As Point = device.GetDevicePoint(destP1.X, destP1.Y)
        Dim rightTop As Point = device.GetDevicePoint(destP2.X, destP1.Y)
        Dim rightBottom As Point = device.GetDevicePoint(destP2.X, destP2.Y)
        Dim leftBottom As Point = device.GetDevicePoint(destP1.X, destP2.Y)

        ' GDI+ maps the image's upper-left, upper-right and lower-left corners onto the three
        ' points, so choosing which corners go into the array produces the flips. Unflipped, the
        ' image's upper-left lands on leftBottom; with a horizontal flip it lands on rightBottom.
        Dim destPs(2) As Point

        If _isReverseHorizon AndAlso _isReverseVertical Then
            destPs(0) = rightTop
            destPs(1) = leftTop
            destPs(2) = rightBottom
        ElseIf _isReverseHorizon Then
            destPs(0) = rightBottom
            destPs(1) = leftBottom
            destPs(2) = rightTop
        ElseIf _isReverseVertical Then
            destPs(0) = leftTop
            destPs(1) = rightTop
            destPs(2) = leftBottom
        Else
            destPs(0) = leftBottom
            destPs(1) = rightBottom
            destPs(2) = leftTop
        End If

        Me.DrawImage(device.Graph, destPs, imageZoomQuality, imageAttr)
    End Sub

    ''' <summary>
    ''' イメージを描画します。
    ''' </summary>
    ''' <param name="device"></param>
    ''' <param name="destWps"></param>
    ''' <param name="imageZoomQuality"></param>
    ''' <param name="imageAttr"></param>
    ''' <remarks></remarks>
    Public Overloads Sub DrawImage(device As SdoDevice, _
            destWps As SdoPointCollection, _
            imageZoomQuality As ImageZoomQuality, _
            imageAttr As ImageAttributes)

        ' Items 0 to 3 are read in the corner order RefreshBefore writes, so the collection must
        ' hold at least four points.
        Dim leftTop As Point = device.GetDevicePoint(destWps.Item(0))
        Dim rightTop As Point = device.GetDevicePoint(destWps.Item(1))
        Dim rightBottom As Point = device.GetDevicePoint(destWps.Item(2))
        Dim leftBottom As Point = device.GetDevicePoint(destWps.Item(3))

        Dim destPs(2) As Point

        If _isReverseHorizon AndAlso _isReverseVertical Then
            destPs(0) = rightTop
            destPs(1) = leftTop
            destPs(2) = rightBottom
        ElseIf _isReverseHorizon Then
            destPs(0) = rightBottom
            destPs(1) = leftBottom
            destPs(2) = rightTop
        ElseIf _isReverseVertical Then
            destPs(0) = leftTop
            destPs(1) = rightTop
            destPs(2) = leftBottom
        Else
            destPs(0) = leftBottom
            destPs(1) = rightBottom
            destPs(2) = leftTop
        End If

        Me.DrawImage(device.Graph, destPs, imageZoomQuality, imageAttr)
    End Sub

    ''' <summary>
    ''' イメージを描画します。
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="destPs"></param>
    ''' <param name="imageZoomQuality"></param>
    ''' <param name="imageAttr"></param>
    ''' <remarks></remarks>
    Private Overloads Sub DrawImage(g As Graphics, destPs() As Point, _
            imageZoomQuality As ImageZoomQuality, _
            imageAttr As ImageAttributes)

        ' An image zoomed down to no width or height covers no pixel; libgdiplus aborts the process
        ' on such a target where GDI+ draws nothing.
        If destPs(0) = destPs(1) OrElse destPs(0) = destPs(2) Then Return

        ' The current modes are saved, and they are changed and restored only when a zoom quality
        ' is given.
        Dim interpolationMode As InterpolationMode = g.InterpolationMode
        Dim pixelOffsetMode As PixelOffsetMode = g.PixelOffsetMode

        If imageZoomQuality IsNot Nothing Then
            ' A ratio of 1 or more (same size or enlarging) uses the In settings; a smaller ratio
            ' uses the Out settings. This path requires _image to be set.
            If GetImageDrawZoomRatio(_image.Width, destPs(0), destPs(1)) >= 1.0! Then
                g.InterpolationMode = imageZoomQuality.InInterpolationMode
                g.PixelOffsetMode = imageZoomQuality.InPixelOffsetMode
            Else
                g.InterpolationMode = imageZoomQuality.OutInterpolationMode
                g.PixelOffsetMode = imageZoomQuality.OutPixelOffsetMode
            End If
        End If

        ' Mono difference: libgdiplus draws an image to three points without the world transform
        ' (a print page placed by TranslateTransform), so the points are mapped and drawn untransformed.
        Dim transform As Matrix = g.Transform
        transform.TransformPoints(destPs)
        g.ResetTransform()
        If imageAttr Is Nothing Then
            ' The source rectangle covers the whole image in pixels, and attributes are passed
            ' only when present.
            g.DrawImage(_image, destPs, New Rectangle(0, 0, _image.Width, _image.Height), GraphicsUnit.Pixel)
        Else
            g.DrawImage(_image, destPs, New Rectangle(0, 0, _image.Width, _image.Height), GraphicsUnit.Pixel, imageAttr)
        End If
        ' The original world transform is restored after the untransformed draw.
        g.Transform = transform

        If imageZoomQuality IsNot Nothing Then
            g.InterpolationMode = interpolationMode
            g.PixelOffsetMode = pixelOffsetMode
        End If
    End Sub

    ''' <summary>
    ''' シェイプ単体をオフセット指定で移動中に作画します。
    ''' </summary>
    ''' <param name="d">マウス操作時の作画への入力値</param>
    ''' <param name="offsetX">X座標のオフセット量</param>
    ''' <param name="offsetY">Y座標のオフセット量</param>
    ''' <remarks></remarks>
    Protected Overrides Sub DrawMovingMe(d As SdoMouseActionDrawArgs, _
             offsetX As Double, offsetY As Double)

        ' Dragging shows only the rectangle unless there is an image and
        ' SdoRoot.IsImageDraggingFullView is set.
        If Me.IsImage = False OrElse SdoRoot.IsImageDraggingFullView = False Then
            DrawMovingRectType(d, offsetX, offsetY)
        Else
            If _angleRadians = 0 Then
                Dim wp1 As SdoPoint = GetLeftBottomPoint()

                ' destP1 is the shifted left-bottom point and destP2 the shifted opposite corner.
                Dim destP1 As SdoPoint = New SdoPoint( _
                    wp1.X + offsetX, wp1.Y + offsetY)
                Dim destP2 As SdoPoint = New SdoPoint( _
                    wp1.X + Width + offsetX, wp1.Y + Height + offsetY)

                If _image IsNot Nothing Then
                    Me.DrawImage(d.Device, destP1, destP2, _
                        d.ImageZoomQuality, Nothing)
                ElseIf _divideImage IsNot Nothing Then
                    _divideImage.DrawImage(d.Device, destP1, destP2, _
                        d.ImageZoomQuality, Nothing)
                End If
            Else
                ' A clone of WorkDatas is shifted point by point. The appended first point is
                ' ignored by the overload, which reads only items 0 to 3.
                Dim destWps As SdoPointCollection = WorkDatas.Clone()

                For i As Integer = 0 To destWps.Count - 1
                    destWps.Item(i).Offset(offsetX, offsetY)
                Next

                destWps.Add(destWps.Item(0))

                If _image IsNot Nothing Then
                    Me.DrawImage(d.Device, destWps, _
                        d.ImageZoomQuality, Nothing)
                ElseIf _divideImage IsNot Nothing Then
                    _divideImage.DrawImage(d.Device, destWps, _
                        d.ImageZoomQuality, Nothing)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 編集ハンドルの移動中に変形したシェイプを作画します。
    ''' </summary>
    ''' <param name="d">マウス操作時の作画への入力値</param>
    ''' <param name="editHandle">変形中の編集ハンドルの上に
    ''' マウスカーソルがある編集ハンドル</param>
    ''' <param name="offsetX">X座標のオフセット量</param>
    ''' <param name="offsetY">Y座標のオフセット量</param>
    ''' <remarks></remarks>
    Public Overrides Sub DrawEditHandleMoving(d As SdoMouseActionDrawArgs, _
             ByRef editHandle As SdoShapeEditHandle, _
             offsetX As Double, offsetY As Double)

        Me.DrawEditHandleMovingOfRectType(d, editHandle, offsetX, offsetY)
    End Sub

    ''' <summary>
    ''' ワーク座標のリフレッシュ処理で、座標のリフレッシュ前処理です。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub RefreshBefore()
        ' The corners are stored as left-bottom, right-bottom, right-top and left-top. For
        ' example, left-bottom (2,3), Width 4 and Height 1 give (2,3), (6,3), (6,4), (2,4).
        ' StandardDrawShape and DrawImage read these corners by index.
        Dim wp1 As SdoPoint = GetLeftBottomPoint()
        Dim wp2 As SdoPoint = New SdoPoint(wp1.X + Width, wp1.Y + Height)

        '角度を０として座標を最適化
        wp1.Optimize(wp2)

        WorkDatas.Clear()

        WorkDatas.Add(wp1.X, wp1.Y)
        WorkDatas.Add(wp2.X, wp1.Y)
        WorkDatas.Add(wp2.X, wp2.Y)
        WorkDatas.Add(wp1.X, wp2.Y)
    End Sub

    ''' <summary>
    ''' XMLエレメントを読込みして、シェイプ属性値を設定します。
    ''' </summary>
    ''' <param name="parent">親エレメント</param>
    ''' <param name="args">XML入出力への入力インターフェース</param>
    ''' <remarks></remarks>
    Public Overrides Sub LoadXml(parent As XmlElement, args As SdoReadXmlIOArgs)
        MyBase.LoadXml(parent, args)

        ' Both images are cleared first, so a missing element, or a disabled image action, leaves
        ' the shape without an image.
        _image = Nothing
        _divideImage = Nothing

        If Me.Root IsNot Nothing AndAlso Me.Root.IsAutoImageAction AndAlso args IsNot Nothing Then
            Dim imagElem As XmlElement = XmlTools.GetChildElement(parent, "Image")

            If imagElem IsNot Nothing Then
                Dim filename As String = XmlTools.GetAttributeValueString(imagElem, "ImageFileName")

                ' StringToObjectDic caches by file name, so shapes that were saved with one shared
                ' image get the same object back again.
                If args.StringToObjectDic.ContainsKey(filename) Then
                    _image = TryCast(args.StringToObjectDic(filename), System.Drawing.Image)
                Else
                    Dim imagePath As String = IO.Path.Combine(args.DataSubFolderPath, filename)

                    Try
                        ' The file is read only when the combined path resolves inside
                        ' DataSubFolderPath. Any exception while reading leaves _image Nothing,
                        ' and that Nothing is still cached under the name.
                        If IsPathInFolder(args.DataSubFolderPath, imagePath) Then
                            Dim bs() As Byte = IO.File.ReadAllBytes(imagePath)
                            _image = SdoImageInfo.CreateImage(bs)
                        End If
                    Catch ex As Exception
                    End Try

                    args.StringToObjectDic.Add(filename, _image)
                End If
            End If

            Dim divideImagElem As XmlElement = XmlTools.GetChildElement(parent, "DivideImage")

            If divideImagElem IsNot Nothing Then
                Dim imageName As String = XmlTools.GetAttributeValueString(divideImagElem, "ImageName")

                ' The divide image uses the same cache. Its first occurrence is built from the
                ' element and stored under ImageName.
                If args.StringToObjectDic.ContainsKey(imageName) Then
                    _divideImage = TryCast(args.StringToObjectDic(imageName), SdoDivideImage)
                Else
                    _divideImage = SdoDivideImage.FromXml(divideImagElem, args)
                    args.StringToObjectDic.Add(imageName, _divideImage)
                End If
            End If
        End If

        ' The flip flags are read whether or not images are loaded.
        _isReverseHorizon = XmlTools.GetAttributeValueBoolean(parent, "IsReverseHorizon")
        _isReverseVertical = XmlTools.GetAttributeValueBoolean(parent, "IsReverseVertical")
    End Sub

    ''' <summary>
    ''' シェイプ属性値をXML属性に書き込みます
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <param name="args">XML入出力への入力インターフェース</param>
    ''' <remarks></remarks>
    Public Overrides Sub WriteXmlAttribute(writer As XmlWriter, args As SdoWriteXmlIOArgs)
        MyBase.WriteXmlAttribute(writer, args)

        XmlTools.WriteAttribute(writer, "IsReverseHorizon", _isReverseHorizon)
        XmlTools.WriteAttribute(writer, "IsReverseVertical", _isReverseVertical)
    End Sub

    ''' <summary>
    ''' シェイプのXMLエレメントを書き込みます
    ''' </summary>
    ''' <param name="writer"></param>
    ''' <param name="args">XML入出力への入力インターフェース</param>
    ''' <remarks></remarks>
    Public Overrides Sub WriteXmlElement(writer As XmlWriter, args As SdoWriteXmlIOArgs)
        MyBase.WriteXmlElement(writer, args)

        ' Image elements are written only when there is a Root, IsAutoImageAction is on, and args
        ' are given.
        If Me.Root IsNot Nothing AndAlso Me.Root.IsAutoImageAction AndAlso args IsNot Nothing Then
            If _image IsNot Nothing Then
                Dim filename As String = Nothing

                ' ObjectToStringDic maps each image object to one file name, so a shared image
                ' produces one file. New names count every entry, including divide images: with
                ' two entries already present the next name is "Image3.png".
                If args.ObjectToStringDic.ContainsKey(_image) Then
                    filename = args.ObjectToStringDic(_image)
                Else
                    filename = "Image" + (args.ObjectToStringDic.Count + 1).ToString() + ".png"
                    ' The name is recorded before the file is written. A failed write is
                    ' rethrown, so the element is not written and the save stops.
                    args.ObjectToStringDic.Add(_image, filename)

                    Try
                        If IO.Directory.Exists(args.DataSubFolderPath) = False Then
                            IO.Directory.CreateDirectory(args.DataSubFolderPath)
                        End If

                        Dim bs() As Byte = SdoImageInfo.ToPngImageBytes(_image)
                        IO.File.WriteAllBytes(IO.Path.Combine(args.DataSubFolderPath, filename), bs)
                    Catch ex As Exception
                        Throw
                    End Try
                End If

                ' The element is written whether the file was just created or reused.
                writer.WriteStartElement("Image")
                XmlTools.WriteAttribute(writer, "ImageFileName", filename)
                writer.WriteEndElement()
            End If

            If _divideImage IsNot Nothing Then
                Dim imageName As String = Nothing
                ' The divide image data is written inline only the first time. Later shapes carry
                ' only ImageName, which LoadXml resolves through its cache. The names share the
                ' counter, for example "DivideImage4".
                Dim isNewImage As Boolean = True

                If args.ObjectToStringDic.ContainsKey(_divideImage) Then
                    imageName = args.ObjectToStringDic(_divideImage)
                    isNewImage = False
                Else
                    imageName = "DivideImage" + (args.ObjectToStringDic.Count + 1).ToString()
                    args.ObjectToStringDic.Add(_divideImage, imageName)
                End If

                writer.WriteStartElement("DivideImage")
                XmlTools.WriteAttribute(writer, "ImageName", imageName)
                If isNewImage Then
                    _divideImage.WriteXml(writer, args, imageName)
                End If
                writer.WriteEndElement()
            End If
        End If
    End Sub

    ''' <summary>
    ''' 指定されたファイルパスがフォルダ内にあるか確認します。
    ''' </summary>
    ''' <param name="folderPath">フォルダパス</param>
    ''' <param name="filePath">ファイルパス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function IsPathInFolder(folderPath As String, filePath As String) As Boolean
        ' Both paths are made absolute, and an empty folder path stands for the current directory.
        ' The trailing separator keeps folder "data" from matching "data2/x". With base "/d/sub",
        ' a file named "../x.png" resolves to "/d/x.png", which gives False. The comparison
        ' ignores case.
        Dim baseFull As String = IO.Path.GetFullPath(If(String.IsNullOrEmpty(folderPath), ".", folderPath))
        Dim separator As String = IO.Path.DirectorySeparatorChar.ToString()
        If Not baseFull.EndsWith(separator, StringComparison.Ordinal) Then
            baseFull = baseFull & separator
        End If
        Dim fileFull As String = IO.Path.GetFullPath(filePath)
        Return fileFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
    End Function

    Private _isDisposed As Boolean = False
End Class
