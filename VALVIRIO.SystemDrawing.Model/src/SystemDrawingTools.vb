' Provides helpers for walking equipment connections and for turning DXF drawings into shapes and
' images. SystemObjectTools follows in- and out-connections past pass-through items.
' UnitDxfManager owns one SdoRoot and, through UnitDxfConverter, loads a DXF file into a page on
' that root, picks a layer by name and returns that layer's shapes as a group or as a list.
' UnitDxfConverter.CreateBitmap draws a shape list on a temporary page, crops the result to the
' drawn pixels and returns a bitmap in which white is transparent or filled with a given color.
' The manager must be disposed to release its root.
Imports VALVIRIO.SystemDrawing.Controller
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports System.Drawing

#Region "SystemObjectTools"
Public Module SystemObjectTools
    ''' <summary>
    ''' Calls GetInItemList with Tube as the pass-through type.
    ''' </summary>
    Function GetNonTubeInItemList(item As ISystemObject) As List(Of ISystemObject)
        Return GetInItemList(Of Tube)(item)
    End Function
    Function GetNonTubeOutItemList(item As ISystemObject) As List(Of ISystemObject)
        Return GetOutItemList(Of Tube)(item)
    End Function

    ''' <summary>
    ''' Walks InItems depth-first and replaces each child of type TThroughItem with that child's own
    ''' inputs, recursively, so the result holds the nearest items of other types. For example, if A
    ''' takes input from tube T1 and from C, T1 from tube T2, and T2 from B, the list for A is [B,
    ''' C]. An item reached along two paths appears twice.
    ''' </summary>
    Function GetInItemList(Of TThroughItem As ISystemObject)(item As ISystemObject) As List(Of ISystemObject)
        Dim ret As New List(Of ISystemObject)
        For Each child As ISystemObject In item.InItems
            If TypeOf child Is TThroughItem Then '通過機器であれば
                ret.AddRange(GetInItemList(Of TThroughItem)(child))
            Else
                ret.Add(child)
            End If
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Mirrors GetInItemList but follows OutItems instead.
    ''' </summary>
    Function GetOutItemList(Of TThroughItem As ISystemObject)(item As ISystemObject) As List(Of ISystemObject)
        Dim ret As New List(Of ISystemObject)
        For Each child As ISystemObject In item.OutItems
            If TypeOf child Is TThroughItem Then '通過機器であれば
                ret.AddRange(GetOutItemList(Of TThroughItem)(child))
            Else
                ret.Add(child)
            End If
        Next
        Return ret
    End Function



End Module
#End Region

Public Class UnitDxfConverter
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Draws the shapes on a temporary page sized to their range and copies the non-white part of
    ''' the screen bitmap. It then makes white transparent or places the image over backFillColor;
    ''' passing Color.Empty keeps the transparency.
    ''' </summary>
    Public Shared Function CreateBitmap(ByVal shapeList As SdoShapeList, ByVal millimeterParPixcel As Double, ByVal backFillColor As Color) As Bitmap
        Dim rangeRect As SdoRectRegion = shapeList.GetRangeRect
        ' The pixel size is the range size times the factor, rounded up, plus one: a width of 10.2
        ' with a factor of 2 gives ceil(20.4) + 1 = 22.
        Dim sz As New System.Drawing.Size(CInt(Math.Ceiling(rangeRect.Width * millimeterParPixcel)) + 1, CInt(Math.Ceiling(rangeRect.Height * millimeterParPixcel)) + 1)

        Dim sdoRoot As New SdoRoot
        Dim envColor As SdoEnvironmentColors = sdoRoot.EnvironmentColors
        ' A white background matches the color that GetMinRect24Bit crops against and that
        ' MakeTransparent removes.
        envColor.Background = Color.White
        sdoRoot.EnvironmentColors = envColor
        Dim page As New SdoPage(sdoRoot, sz)
        ' With no paper, margin, grid or line widths and a scale of 1, only the shapes are drawn
        ' over the background.
        page.PaperVisible = False
        page.PaperMarginPixel = New Point(0, 0)
        page.PaperKey = SdoPaperKeys.Original
        page.PaperOriginalSize = sz  '1000=１ｍｍ
        page.PaperScale = 1.0    '倍率を元に戻す
        page.GridVisible = False
        page.LineWidthDraw = False
        page.Layers.ItemAt(0).FunctionPointsVisible = False
        page.Activate()
        page.ScreenDevice.Graph.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
        page.Shapes.AddShapesCopy(shapeList, Nothing, Nothing)
        page.Shapes.RefreshAll()
        Dim allRangeRect As New SdoRectRegion(page.Shapes.GetAllRangeRect)
        ' Shifting by the negated top-left corner of the range moves that corner to zero.
        page.Shapes.MoveOffset(-allRangeRect.X1, -allRangeRect.Y1)
        allRangeRect = page.Shapes.GetAllRangeRect
        ' The zoom window runs in X to the bitmap width, and in Y from one pixel below zero to one
        ' pixel short of the height. With a 22 x 22 size and a factor of 2, X ends at 11 and Y
        ' spans -0.5 to 10.5.
        allRangeRect.X2 = sz.Width / millimeterParPixcel
        allRangeRect.Y1 = -1.0 / millimeterParPixcel
        allRangeRect.Y2 = (sz.Height - 1) / millimeterParPixcel
        page.ZoomArea(allRangeRect)

        ' Gives the bounds of the non-white pixels, or the whole bitmap when only white was drawn
        ' or the format is not 3 bytes per pixel.
        Dim rc As Rectangle = GetMinRect24Bit(page.ScreenDevice.Bitmap, Color.White)
        Dim bmp As New Bitmap(rc.Width, rc.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.InterpolationMode = Drawing2D.InterpolationMode.Low
        ' Copies only the cropped rectangle, placing it at the new bitmap's top-left corner.
        g.DrawImage(page.ScreenDevice.Bitmap, 0, 0, rc, GraphicsUnit.Pixel)
        g.Dispose()
        bmp.MakeTransparent(Color.White)

        ' Any color other than Color.Empty is painted first, the transparent image is drawn over
        ' it, and the result replaces bmp.
        If backFillColor.IsEmpty = False Then
            Dim bmp2 As New Bitmap(rc.Width, rc.Height)
            Dim g2 As Graphics = Graphics.FromImage(bmp2)
            Dim sb As New SolidBrush(backFillColor)
            g2.FillRectangle(sb, 0, 0, rc.Width, rc.Height)
            sb.Dispose()
            g2.DrawImage(bmp, 0, 0)
            g2.Dispose()
            bmp.Dispose()
            bmp = bmp2
        End If

        ' The temporary page and root are released only after the bitmap has been copied out of
        ' the screen device.
        page.Dispose()
        sdoRoot.Dispose()

        Return bmp
    End Function

    ''' <summary>
    ''' Finds the smallest rectangle holding every pixel whose B, G and R bytes differ from
    ''' backgroundColor. Formats other than 3 bytes per pixel get the full bitmap bounds.
    ''' </summary>
    Private Shared Function GetMinRect24Bit(ByVal bmp As Bitmap, ByVal backgroundColor As Color) As Drawing.Rectangle

        Dim minRec As New Rectangle(0, 0, bmp.Width, bmp.Height)
        Dim byteCount As Integer = System.Drawing.Image.GetPixelFormatSize(bmp.PixelFormat) \ 8
        If byteCount <> 3 Then
            Return minRec
        End If

        Dim bmpData As System.Drawing.Imaging.BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), _
        System.Drawing.Imaging.ImageLockMode.ReadOnly, bmp.PixelFormat)
        Dim ptr As IntPtr = bmpData.Scan0     ' ビットマップデータの先頭アドレスを取得
        ' Rows are copied with their stride, so row h starts at h * Stride even when padding
        ' follows the pixels.
        Dim pixels(bmpData.Height * bmpData.Stride - 1) As Byte
        System.Runtime.InteropServices.Marshal.Copy(ptr, pixels, 0, pixels.Length)

        Dim top As Integer = -1
        Dim left As Integer = -1
        Dim bottom As Integer = -1
        Dim right As Integer = -1

        ''上
        For h As Integer = 0 To bmpData.Height - 1
            Dim pos1 As Integer = (h * bmpData.Stride)
            For w As Integer = 0 To bmpData.Width - 1
                If pixels(pos1 + 0) <> backgroundColor.B OrElse pixels(pos1 + 1) <> backgroundColor.G OrElse pixels(pos1 + 2) <> backgroundColor.R Then
                    top = h
                    ' Setting the counter past the last row ends the outer loop once Exit For
                    ' leaves the inner one; each later scan ends the same way.
                    h = bmpData.Height
                    Exit For
                End If
                pos1 += byteCount
            Next
        Next
        ' When no pixel differs from the background, the other three scans are skipped and the
        ' full bounds are returned.
        If top >= 0 Then

            ''下
            For h As Integer = bmpData.Height - 1 To 0 Step -1
                Dim pos1 As Integer = (h * bmpData.Stride)
                For w As Integer = 0 To bmpData.Width - 1
                    If pixels(pos1 + 0) <> backgroundColor.B OrElse pixels(pos1 + 1) <> backgroundColor.G OrElse pixels(pos1 + 2) <> backgroundColor.R Then
                        bottom = h
                        h = 0
                        Exit For
                    End If
                    pos1 += byteCount
                Next
            Next
            ''左
            For w As Integer = 0 To bmpData.Width - 1
                ' Column scans start at w * byteCount and step down one stride per row.
                Dim pos1 As Integer = (w * byteCount)
                For h As Integer = 0 To bmpData.Height - 1
                    If pixels(pos1 + 0) <> backgroundColor.B OrElse pixels(pos1 + 1) <> backgroundColor.G OrElse pixels(pos1 + 2) <> backgroundColor.R Then
                        left = w
                        w = bmpData.Width
                        Exit For
                    End If
                    pos1 += bmpData.Stride
                Next
            Next
            ''右
            For w As Integer = bmpData.Width - 1 To 0 Step -1
                Dim pos1 As Integer = (w * byteCount)
                For h As Integer = 0 To bmpData.Height - 1
                    If pixels(pos1 + 0) <> backgroundColor.B OrElse pixels(pos1 + 1) <> backgroundColor.G OrElse pixels(pos1 + 2) <> backgroundColor.R Then
                        right = w
                        w = 0
                        Exit For
                    End If
                    pos1 += bmpData.Stride
                Next
            Next
            ' The edges are inclusive: with differing pixels only at (10, 20) and (30, 40), the
            ' result is x 10, y 20, width 21, height 21.
            minRec = New Rectangle(left, top, right - left + 1, bottom - top + 1)
        End If
        bmp.UnlockBits(bmpData)

        Return minRec
    End Function

    ''' <summary>
    ''' Runs the same four edge scans on 4-byte pixels and compares B, G, R and A. When
    ''' backgroundColor is fully transparent, only the alpha byte is checked, so any pixel with
    ''' nonzero alpha counts as drawn.
    ''' </summary>
    Private Shared Function GetMinRect32Bit(ByVal bmp As Bitmap, ByVal backgroundColor As Color) As Drawing.Rectangle

        Dim minRec As New Rectangle(0, 0, bmp.Width, bmp.Height)
        Dim byteCount As Integer = System.Drawing.Image.GetPixelFormatSize(bmp.PixelFormat) \ 8
        If byteCount <> 4 Then
            Return minRec
        End If

        Dim bmpData As System.Drawing.Imaging.BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), _
        System.Drawing.Imaging.ImageLockMode.ReadOnly, bmp.PixelFormat)
        Dim ptr As IntPtr = bmpData.Scan0     ' ビットマップデータの先頭アドレスを取得
        Dim pixels(bmpData.Height * bmpData.Width * byteCount) As Byte
        System.Runtime.InteropServices.Marshal.Copy(ptr, pixels, 0, pixels.Length)

        Dim top As Integer = -1
        Dim left As Integer = -1
        Dim bottom As Integer = -1
        Dim right As Integer = -1

        ''上
        For h As Integer = 0 To bmpData.Height - 1
            Dim pos1 As Integer = (h * bmpData.Width * byteCount)
            For w As Integer = 0 To bmpData.Width - 1
                If backgroundColor.A = 0 Then
                    If pixels(pos1 + 3) = 0 Then
                        pos1 += byteCount
                        Continue For
                    End If
                    top = h
                    h = bmpData.Height
                    Exit For
                ElseIf pixels(pos1 + 0) <> backgroundColor.B OrElse pixels(pos1 + 1) <> backgroundColor.G OrElse pixels(pos1 + 2) <> backgroundColor.R OrElse pixels(pos1 + 3) <> backgroundColor.A Then
                    top = h
                    h = bmpData.Height
                    Exit For
                End If
                pos1 += byteCount
            Next
        Next
        If top >= 0 Then

            ''下
            For h As Integer = bmpData.Height - 1 To 0 Step -1
                Dim pos1 As Integer = (h * bmpData.Width * byteCount)
                For w As Integer = 0 To bmpData.Width - 1
                    If backgroundColor.A = 0 Then
                        If pixels(pos1 + 3) = 0 Then
                            pos1 += byteCount
                            Continue For
                        End If
                        bottom = h
                        h = 0
                        Exit For
                    ElseIf pixels(pos1 + 0) <> backgroundColor.B OrElse pixels(pos1 + 1) <> backgroundColor.G OrElse pixels(pos1 + 2) <> backgroundColor.R OrElse pixels(pos1 + 3) <> backgroundColor.A Then
                        bottom = h
                        h = 0
                        Exit For
                    End If
                    pos1 += byteCount
                Next
            Next
            ''左
            For w As Integer = 0 To bmpData.Width - 1
                Dim pos1 As Integer = (w * byteCount)
                For h As Integer = 0 To bmpData.Height - 1
                    If backgroundColor.A = 0 Then
                        If pixels(pos1 + 3) = 0 Then
                            pos1 += (bmpData.Width * byteCount)
                            Continue For
                        End If
                        left = w
                        w = bmpData.Width
                        Exit For
                    ElseIf pixels(pos1 + 0) <> backgroundColor.B OrElse pixels(pos1 + 1) <> backgroundColor.G OrElse pixels(pos1 + 2) <> backgroundColor.R OrElse pixels(pos1 + 3) <> backgroundColor.A Then
                        left = w
                        w = bmpData.Width
                        Exit For
                    End If
                    pos1 += (bmpData.Width * byteCount)
                Next
            Next
            ''右
            For w As Integer = bmpData.Width - 1 To 0 Step -1
                Dim pos1 As Integer = (w * byteCount)
                For h As Integer = 0 To bmpData.Height - 1
                    If backgroundColor.A = 0 Then
                        If pixels(pos1 + 3) = 0 Then
                            pos1 += (bmpData.Width * byteCount)
                            Continue For
                        End If
                        right = w
                        w = 0
                        Exit For
                    ElseIf pixels(pos1 + 0) <> backgroundColor.B OrElse pixels(pos1 + 1) <> backgroundColor.G OrElse pixels(pos1 + 2) <> backgroundColor.R OrElse pixels(pos1 + 3) <> backgroundColor.A Then
                        right = w
                        w = 0
                        Exit For
                    End If
                    pos1 += (bmpData.Width * byteCount)
                Next
            Next
            minRec = New Rectangle(left, top, right - left + 1, bottom - top + 1)
        End If
        bmp.UnlockBits(bmpData)

        Return minRec
    End Function

    ''' <summary>
    ''' Returns the first layer, in page order, whose upper-cased text contains layerName, or
    ''' Nothing if none does. Because the match is by containment, DETAIL also matches a layer named
    ''' "DETAIL_A".
    ''' </summary>
    Public Shared Function GetLayer(ByVal page As SdoPage, ByVal layerName As String) As SdoLayer
        For Each layer As SdoLayer In page.Layers
            If layer.Text.ToUpper.Contains(layerName) Then
                Return layer
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads the DXF file into a new page on root and returns that page to the caller. The result
    ''' is Nothing when the file fails to load or the loader returns 0, and in the second case the
    ''' new page is disposed first.
    ''' </summary>
    Public Shared Function CreateDxfShapePage(ByVal dxfFilePath As String, ByVal root As SdoRoot) As SdoPage
        Dim page As SdoPage = Nothing
        Dim dxfDraw As New DirectDXFStream()
        If dxfDraw.LoadFile(dxfFilePath, Nothing) = True Then
            Dim pg As New SdoPage(root)
            Dim lineLoader As New DirectDXFforPage()
            If lineLoader.Load(pg, Nothing, "", -1, dxfDraw, False, 0.0, 0.0) = 0 Then
                pg.Dispose()
                pg = Nothing
            Else
                page = pg
            End If
        End If
        Return page
    End Function
End Class

Public Class UnitDxfManager
    Implements IDisposable
#Region "Disposable Support"
    ''' <summary>
    ''' Every page this manager creates is attached to this root, and Dispose releases it.
    ''' </summary>
    Private _sdoRoot As SdoRoot = Nothing
    Private _dxfRootFolderPath As String = Nothing
    Private isDisposed As Boolean = False
    Public Sub New(ByVal dxfRootFolderPath As String)
        _dxfRootFolderPath = dxfRootFolderPath
        _sdoRoot = New SdoRoot
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The root is disposed once; later calls do nothing.
        If Not Me.isDisposed Then
            If disposing Then
                '個別に時間がかかる場合はレイヤー情報を持つようにすること

                If _sdoRoot Is Nothing = False Then
                    _sdoRoot.Dispose()
                    _sdoRoot = Nothing
                End If
            End If
        End If
        Me.isDisposed = True
    End Sub

#Region " IDisposable Support "
    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。Dispose(ByVal disposing As Boolean) にクリーンアップ コードを記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

    Public ReadOnly Property SdoRoot As SdoRoot
        Get
            Return Me._sdoRoot
        End Get
    End Property
    Public ReadOnly Property DxfRootFolderPath As String
        Get
            Return Me._dxfRootFolderPath
        End Get
    End Property

    ''' <summary>
    ''' The numeric value of a view type is what replaces "*" in a file name prefix.
    ''' </summary>
    Public Enum DataOrientationTypes
        平面図 = 1
        側面図 = 2
    End Enum

    ''' <summary>
    ''' Joins the name to the root folder and then appends ".dxf", so the name is given without an
    ''' extension.
    ''' </summary>
    Public Function GetDxfFilePath(ByVal dxfFileName As String) As String
        Return IO.Path.Combine(Me._dxfRootFolderPath, dxfFileName) & ".dxf"
    End Function

    Public Function GetDxfFilePath(ByVal dxfFileNamePrefix As String, ByVal dataOrientationType As DataOrientationTypes) As String
        Dim dxfFileName As String = Me.GetDxfFileName(dxfFileNamePrefix, dataOrientationType)
        Return System.IO.Path.Combine(Me._dxfRootFolderPath, dxfFileName)
    End Function

    Public Function GetDxfFileName(ByVal dxfFileNamePrefix As String, ByVal dataOrientationType As DataOrientationTypes) As String
        ' Replaces every "*" in the prefix with the view number: "U*_A" with 側面図 (2) gives
        ' "U2_A.dxf".
        Return dxfFileNamePrefix.Replace("*", CInt(dataOrientationType).ToString()) & ".dxf"
    End Function

    ''' <summary>
    ''' Builds the path from the prefix and the view, then loads the file from the DETAIL layer.
    ''' </summary>
    Public Function CreateUnitShape(ByVal dxfFileNamePrefix As String, ByVal dataOrientationType As DataOrientationTypes) As SdoShape
        Dim dxfFilePath As String = Me.GetDxfFilePath(dxfFileNamePrefix, dataOrientationType)
        Return Me.CreateUnitShape(dxfFilePath)
    End Function

    Public Function CreateUnitShapeFromFileName(ByVal dxfFileName As String, Optional searchLayer As String = DxfLayerNames.DETAIL) As SdoShape
        Dim dxfFilePath As String = Me.GetDxfFilePath(dxfFileName)
        Return Me.CreateUnitShape(dxfFilePath, searchLayer)
    End Function

    ''' <summary>
    ''' These are layer names for searchLayer, which GetLayer matches by containment in the
    ''' upper-cased layer text.
    ''' </summary>
    Public Class DxfLayerNames

        Public Const OUTLINE As String = "OUTLINE"
        Public Const DETAIL As String = "DETAIL"
        Public Const BASIS As String = "BASIS"
        Public Const SIZE As String = "SIZE"
        Public Const NOTE As String = "NOTE"

        Public Const ARRANGE As String = "ARRANGE"
        Public Const FIX As String = "FIX"
        Public Const SERVICESPACE As String = "SERVICESPACE"

        Public Const ETC As String = "ETC"

        Private Sub New()
        End Sub

    End Class

    ''' <summary>
    ''' Loads the file, takes the shapes of the first layer matching searchLayer, and returns them
    ''' grouped on the loaded page. Returns Nothing for a null path, a file that fails to load, a
    ''' missing or empty layer, or any exception.
    ''' </summary>
    Public Function CreateUnitShape(ByVal dxfFilePath As String, Optional searchLayer As String = DxfLayerNames.DETAIL) As SdoShape
        Dim retGr As SdoGroupShape = Nothing
        If dxfFilePath Is Nothing = False Then
            Try
                Dim page As SdoPage = UnitDxfConverter.CreateDxfShapePage(dxfFilePath, _sdoRoot)
                If page Is Nothing = False Then
                    Dim shapeList As SdoShapeList = Nothing
                    Dim layer = UnitDxfConverter.GetLayer(page, searchLayer)
                    If layer Is Nothing = False Then
                        shapeList = page.Shapes.GetLayerShapeList(layer.Key)
                    End If
                    ' A missing layer and an empty one are handled alike: the page is disposed and
                    ' Nothing is returned.
                    If shapeList Is Nothing OrElse shapeList.Count = 0 Then
                        page.Dispose()
                        page = Nothing
                    Else
                        For Each shp As SdoShape In shapeList
                            ' Clearing the print widths and forcing black, then refreshing, makes
                            ' every shape draw alike whatever its DXF styles were.
                            shp.LinePrintWidth.Items.Clear()
                            shp.LineColor = Color.Black
                            shp.Refresh()
                        Next
                        ' The page is not disposed on this path, and the group is added to its
                        ' shapes.
                        retGr = page.Shapes.AddGroup(shapeList.ToParentList, -1)
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
        Return retGr
    End Function



    Public Function CreateUnitShapeListFromFileName(ByVal dxfFileName As String) As sdoShapeList
        Dim dxfFilePath As String = GetDxfFilePath(dxfFileName)
        Return CreateUnitShapeList(dxfFilePath)
    End Function

    ''' <summary>
    ''' Returns the DETAIL layer's shapes as they sit on the loaded page, or Nothing for a null
    ''' path, a failed load, a missing layer or any exception.
    ''' </summary>
    Public Function CreateUnitShapeList(ByVal dxfFilePath As String) As sdoShapeList
        Dim shapeList As SdoShapeList = Nothing
        If dxfFilePath Is Nothing = False Then
            Try
                Dim page As SdoPage = UnitDxfConverter.CreateDxfShapePage(dxfFilePath, _sdoRoot)
                If page Is Nothing = False Then
                    ' Always uses the DETAIL layer. Unlike CreateUnitShape, an empty list is
                    ' returned as it is, and the page is disposed only when the layer is missing.
                    Dim layer = UnitDxfConverter.GetLayer(page, "DETAIL")
                    If layer Is Nothing = False Then
                        shapeList = page.Shapes.GetLayerShapeList(layer.Key)
                    Else
                        page.Dispose()
                        page = Nothing
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
        Return shapeList
    End Function
End Class
