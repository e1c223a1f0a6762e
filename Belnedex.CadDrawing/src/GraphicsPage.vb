' Creates a GDI graphics device bound to a window handle and device context, and sets up the views
' of one layout of a drawing database. It then keeps only the resulting LayoutHelperDevice for
' drawing and releases it on Dispose. The constructor loads the module, creates the device, writes
' the window properties, builds the display context and sets up the views. It then disposes its
' local wrappers and applies the palette, background and render mode. Any exception is caught and
' swallowed, so LayoutHelper can be Nothing afterwards, and callers must check it.
Imports Teigha.DatabaseServices
Imports Teigha.GraphicsSystem
Imports Teigha.Runtime
Imports Teigha.GraphicsInterface
Friend Class GraphicsPage
    Implements IDisposable


    ' ビュー等の情報を保持します.
    Private _layoutHelper As LayoutHelperDevice = Nothing

    ' リソースが既に解放されているか調べます.
    Private _isDisposed As Boolean = False


    ''' <summary>
    ''' コンストラクタです.
    ''' </summary>
    ''' <param name="database"></param>
    ''' <param name="layoutId"></param>
    ''' <param name="logicalPalette"></param>
    ''' <param name="backgroundColor"></param>
    ''' <param name="windowHWND"></param>
    ''' <param name="windowHDC"></param>
    Public Sub New(ByVal database As Database, ByVal layoutId As ObjectId, ByVal logicalPalette As System.Drawing.Color(), ByVal backgroundColor As System.Drawing.Color, ByVal windowHWND As IntPtr, ByVal windowHDC As IntPtr)
        Dim gs As GsModule = Nothing
        Dim device As Device = Nothing
        Dim context As ContextForDbDatabase = Nothing
        Try
            ' WinGDI(ダブルバッファ非対応)
            If gs Is Nothing Then
                gs = DirectCast(SystemObjects.DynamicLinker.LoadModule("WinGDI.txv", False, True), GsModule)
            End If

            device = gs.CreateDevice()
            Dim properties As Dictionary = device.Properties
            ' デバイス生成に必要なハンドルを設定します.
            If windowHWND <> IntPtr.Zero AndAlso properties.Contains("WindowHWND") Then
                properties.AtPut("WindowHWND", New RxVariant(windowHWND))
            End If
            If windowHDC <> IntPtr.Zero AndAlso properties.Contains("WindowHDC") Then
                properties.AtPut("WindowHDC", New RxVariant(windowHDC))
            End If
            If properties.Contains("UseTextOut") Then
                properties.AtPut("UseTextOut", New RxVariant(True))
            End If

            ' The properties wrapper is released once the values are written.
            If properties IsNot Nothing Then
                properties.Dispose()
                properties = Nothing
            End If

            ' 表示設定クラスを作成する.
            context = New ContextForDbDatabase(database)
            context.PaletteBackground = backgroundColor
            context.UseGsModel = True

            ' 表示領域名を設定してデバイスを生成します.
            If layoutId.IsValid Then
                ' A valid layout id selects that layout; otherwise the database's active layout is
                ' used.
                Me._layoutHelper = LayoutHelperDevice.SetupLayoutViews(layoutId, device, context)
            Else
                Me._layoutHelper = LayoutHelperDevice.SetupActiveLayoutViews(device, context)
            End If
            ' Local wrappers are disposed once the helper exists; from here on the page works only
            ' through _layoutHelper.
            If device IsNot Nothing Then
                device.Dispose()
                device = Nothing
            End If
            If context IsNot Nothing Then
                context.Dispose()
                context = Nothing
            End If

            If gs IsNot Nothing Then
                gs.Dispose()
                gs = Nothing
            End If

            ' 背景色を設定します.
            Me._layoutHelper.SetLogicalPalette(logicalPalette)
            Me._layoutHelper.BackgroundColor = backgroundColor
            Me._layoutHelper.ActiveView.Mode = RenderMode.Optimized2D
            ' Invalidates the whole model so the next update redraws everything with the new
            ' settings.
            Me._layoutHelper.Model.Invalidate(InvalidationHint.kInvalidateAll) '200723ADD Showxy描画用変更
        Catch e As System.Exception
            If device IsNot Nothing Then
                device.Dispose()
                device = Nothing
            End If
            If context IsNot Nothing Then
                context.Dispose()
                context = Nothing
            End If
            If gs IsNot Nothing Then
                gs.Dispose()
                gs = Nothing
            End If
        End Try

    End Sub


    ''' <summary>
    ''' デストラクタです.
    ''' </summary>
    ''' <param name="disposing"></param>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag lets Dispose run more than once; the helper is released only the first time.
        If Me._isDisposed = False Then
            If Me._layoutHelper IsNot Nothing Then
                Me._layoutHelper.Dispose()
                Me._layoutHelper = Nothing
            End If
            Me._isDisposed = True
        End If
    End Sub

    ''' <summary>メモリを解放します.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>Gets the layout helper.</summary>
    ''' <value>The layout helper.</value>
    Public ReadOnly Property LayoutHelper As LayoutHelperDevice
        Get
            Return Me._layoutHelper
        End Get
    End Property

End Class
