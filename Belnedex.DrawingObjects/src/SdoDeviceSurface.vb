''' <summary>
''' Holds the drawing target used by SdoDevice: either a Bitmap with a speed-tuned Graphics created
''' from it, or an external Graphics with a given size and no Bitmap. On request it builds a GDI
''' memory DC holding a snapshot of the Bitmap, so the device can BitBlt from it. Replacing the
''' Bitmap, or disposing, first restores and deletes that DC and GDI bitmap, then disposes the
''' Graphics, including one passed in from outside.
''' </summary>
<Serializable()>
Public NotInheritable Class SdoDeviceSurface
    Implements IDisposable


#Region "初期化"
    '以前は、Deviceの中でイメージプロパティ他を持っていたが、SdoStateDrawingをサポートする為に外部を呼び出しに対応する必要がある為、
    'MemoryStream(Surface)クラスを作ってそこで持たせる事にした。
    '▼▼▼▼▼▼ コンストラクタ ▼▼▼▼▼▼'
    Public Sub New(bmp As Bitmap)
        _bitmap = bmp
        _graphics = CreateGraphics(bmp)
    End Sub
    ''' <summary>
    ''' No Bitmap is kept here, so CreateScreenGdiBitmap does nothing and SdoDevice.Bitmap returns
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal g As Graphics, surfaceSize As Size)
        _graphics = g
        _surfaceSize = surfaceSize
    End Sub
    Public Sub New(ByVal g As Graphics, surfaceSize As SizeF)
        _graphics = g
        _surfaceSize = surfaceSize.ToSize
    End Sub
    '▲▲▲▲▲▲ コンストラクタ ▲▲▲▲▲▲'

    '▼▼▼▼▼▼ Dispose ▼▼▼▼▼▼'
    Dim _isDisposed As Boolean = False
    Protected Sub Dispose(ByVal disposing As Boolean)
        If Not MyClass._isDisposed Then
            DisposeScreenGdiBitmap()
            DisposeGraphics()
            _isDisposed = True
        End If
    End Sub
    ''' <summary>リソースを解放</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    '▲▲▲▲▲▲ Dispose ▲▲▲▲▲▲'

    Private Function CreateGraphics(ByVal bmp As Bitmap) As Graphics
        If bmp Is Nothing Then : Return Nothing : End If
        Dim g As Graphics = System.Drawing.Graphics.FromImage(bmp) '↓gdiDc=IntPtr.Zero
        If bmp IsNot Nothing Then
            ' Size follows whichever bitmap was last set.
            _surfaceSize = bmp.Size
        End If
        Me.InitializeGraphics(g)
        Return g
    End Function
#End Region

    Friend Property Bitmap As Bitmap
        Get
            Return _bitmap
        End Get
        Set(ByVal value As Bitmap)
            ' Assigning the same bitmap again is a no-op, so its Graphics is not recreated.
            If (Not Object.ReferenceEquals(_bitmap, value)) Then
                DisposeScreenGdiBitmap()
                DisposeGraphics()
                '↓初期化時だけでなくどのタイミングでも変更可能とする。
                _bitmap = value
                _graphics = CreateGraphics(_bitmap)
            End If
        End Set
    End Property
    Private _bitmap As Bitmap = Nothing
    Public ReadOnly Property Size As Size
        Get
            Return _surfaceSize
        End Get
    End Property
    Private _surfaceSize As New Size()
    Friend ReadOnly Property Graph As Graphics
        Get
            Return _graphics
        End Get
    End Property
    Private _graphics As Graphics = Nothing

    Public ReadOnly Property GdiDc As IntPtr
        Get
            Return _gdiDc
        End Get
    End Property
    Private _gdiDc As IntPtr = IntPtr.Zero
    Public ReadOnly Property GdiBmp As IntPtr
        Get
            Return _gdiBmp
        End Get
    End Property
    Private _gdiBmp As IntPtr = IntPtr.Zero
    Private _gdiPreObj As IntPtr = IntPtr.Zero
    Private Sub InitializeGraphics(ByVal g As Graphics)
        ' Starts at (0,0); SdoDevice moves it when the viewport changes.
        g.RenderingOrigin = New Point(0, 0)
        g.SmoothingMode = Drawing.Drawing2D.SmoothingMode.HighSpeed
        g.CompositingQuality = Drawing.Drawing2D.CompositingQuality.HighSpeed
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
        g.InterpolationMode = Drawing.Drawing2D.InterpolationMode.NearestNeighbor
        g.PixelOffsetMode = Drawing.Drawing2D.PixelOffsetMode.HighSpeed
    End Sub

    Private Sub DisposeGraphics()
        If _graphics IsNot Nothing Then
            _graphics.Dispose()
            _graphics = Nothing
        End If
    End Sub
    Friend Sub CreateScreenGdiBitmap()
        If _bitmap Is Nothing Then : Return : End If
        ' Any earlier snapshot is released first, so repeated calls do not leak DCs.
        DisposeScreenGdiBitmap()
        _gdiBmp = _bitmap.GetHbitmap
        _gdiDc = Gdi32.CreateCompatibleDC(IntPtr.Zero)
        ' The previously selected object is kept so it can be selected back before the DC is
        ' deleted.
        _gdiPreObj = Gdi32.SelectObject(_gdiDc, _gdiBmp)
    End Sub
    Private Sub DisposeScreenGdiBitmap()
        If _gdiDc <> IntPtr.Zero Then
            ' The bitmap is deselected before DeleteDC and DeleteObject, and the handles are then
            ' zeroed so CopySurface falls back to the Bitmap.
            Gdi32.SelectObject(_gdiDc, _gdiPreObj)
            Gdi32.DeleteDC(_gdiDc)
            Gdi32.DeleteObject(_gdiBmp)
            _gdiPreObj = IntPtr.Zero
            _gdiBmp = IntPtr.Zero
            _gdiDc = IntPtr.Zero
        End If
    End Sub
End Class
