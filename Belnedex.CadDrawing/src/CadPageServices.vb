' Starts the Teigha runtime and a host application service for the whole process, and keeps one
' shared off-screen drawing surface made of a bitmap, its Graphics and that Graphics' device
' context. All of these live in Shared fields. The first instance constructed creates the runtime
' and host services and registers the host services as the current HostApplicationServices, and
' later instances reuse them. Disposing any instance tears them down together with the surface.
' CreateShapeExtension lets the shape collection build CadPageShape objects alongside the standard
' shape types.
Imports System.Drawing

Imports Teigha.Runtime
Imports Teigha.DatabaseServices

Imports Belnedex.DrawingObjects

''' <summary>
''' CadPageの機能を利用する為のサービスです
''' このクラスが解放されるまで、すべてのCadPage機能を利用できます
''' </summary>
Public NotInheritable Class CadPageServices : Implements IDisposable
    Private _isDisposed As Boolean = False
    Private Shared _teighaRuntimeServices As Teigha.Runtime.Services = Nothing
    Private Shared _exHostAppServices As ExHostApplicationServices = Nothing


    ''' <summary>
    ''' An empty Size means no surface exists; CreateCommonSurface compares requests against it and
    ''' DisposeCommonSurface resets it.
    ''' </summary>
    Private Shared _commonSurfaceSize As Size = New Size()
    Private Shared _commonSurfaceBmp As Bitmap = Nothing
    Private Shared _commonSurfaceGraphics As Graphics = Nothing
    ''' <summary>
    ''' Non-zero exactly while a surface exists, and DisposeCommonSurface uses it as the test for
    ''' whether there is anything to free.
    ''' </summary>
    Private Shared _commonSurfaceDc As IntPtr = IntPtr.Zero


    Public Sub New()
        Me.New(Nothing)
    End Sub

    Public Sub New(cadUseFileFindFolderPaths As IEnumerable(Of String))
        If _teighaRuntimeServices Is Nothing Then
            _teighaRuntimeServices = New Teigha.Runtime.Services()
        End If
        If _exHostAppServices Is Nothing Then
            ' Only the instance that creates the host services uses its folder list; while those
            ' services exist, paths given to later instances are ignored.
            _exHostAppServices = New ExHostApplicationServices(cadUseFileFindFolderPaths)
            Teigha.DatabaseServices.HostApplicationServices.Current = _exHostAppServices
        End If
    End Sub

    Private Sub Dispose(disposing As Boolean)
        If Not Me._isDisposed Then
            ' The shared services are released only when disposing is true, which ends them for
            ' every instance. The common surface is freed in either case.
            If disposing Then
                If _exHostAppServices IsNot Nothing Then
                    _exHostAppServices.Dispose()
                    _exHostAppServices = Nothing
                End If

                If _teighaRuntimeServices IsNot Nothing Then
                    ' Errors raised while shutting down the runtime are swallowed, so the field is
                    ' still cleared and the surface still freed.
                    Try
                        _teighaRuntimeServices.Dispose()
                    Catch ex As Exception
                    End Try
                    _teighaRuntimeServices = Nothing
                End If

            End If

            Me.DisposeCommonSurface()

            Me._isDisposed = True
        End If
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' ホストアプリケーションサービス
    ''' </summary>
    Public Shared ReadOnly Property HostAppServices() As ExHostApplicationServices
        Get
            Return _exHostAppServices
        End Get
    End Property


    ''' <summary>
    ''' 共通Surfaceサイズを返します
    ''' </summary>
    Public Shared ReadOnly Property CommonSurfaceSize As Size
        Get
            Return _commonSurfaceSize
        End Get
    End Property
    ''' <summary>
    ''' 共通Surfaceデバイスコンテキストを返します
    ''' </summary>
    Public Shared ReadOnly Property CommonSurfaceDc As IntPtr
        Get
            Return _commonSurfaceDc
        End Get
    End Property

    ''' <summary>
    ''' 共通Surfaceのビットマップを返します
    ''' </summary>
    Public Shared ReadOnly Property CommonSurfaceBitmap As Bitmap
        Get
            Return _commonSurfaceBmp
        End Get
    End Property

    ''' <summary>
    ''' 共通Surfaceを作成します
    ''' </summary>
    ''' <param name="surfaceSize">サーフェスサイズ</param>
    Public Shared Sub CreateCommonSurface(surfaceSize As Size)
        ' Asking again for the current size keeps the existing surface. Because the unset size is
        ' empty, a request for 0x0 with no surface returns without creating anything.
        If surfaceSize = _commonSurfaceSize Then Return
        ' A different size replaces the old surface entirely, so any DC or Bitmap taken from the
        ' properties earlier is no longer valid.
        DisposeCommonSurface()

        '作成
        ' The surface is a managed bitmap; the device context of a Graphics on it is what the
        ' CAD device draws into, and CommonSurfaceBitmap is what the shapes copy from.
        _commonSurfaceBmp = New Bitmap(surfaceSize.Width, surfaceSize.Height)
        _commonSurfaceGraphics = Graphics.FromImage(_commonSurfaceBmp)
        _commonSurfaceDc = _commonSurfaceGraphics.GetHdc()

        _commonSurfaceSize = surfaceSize
    End Sub

    ''' <summary>
    ''' 共通Surfaceを作成している場合、これを破棄します
    ''' </summary>
    Private Shared Sub DisposeCommonSurface()
        If _commonSurfaceDc <> IntPtr.Zero Then
            ' Disposing the Graphics gives back its device context; the bitmap goes after it.
            _commonSurfaceGraphics.Dispose()
            _commonSurfaceBmp.Dispose()

            _commonSurfaceBmp = Nothing
            _commonSurfaceGraphics = Nothing
            _commonSurfaceDc = IntPtr.Zero
            _commonSurfaceSize = New Size()
        End If

    End Sub

    ''' <summary>
    ''' CadPageシェイプを作成します
    ''' </summary>
    ''' <param name="shapes">作成元のコレクション</param>
    ''' <param name="shapeType">シェイプ種類</param>
    ''' <param name="key">Key</param>
    ''' <param name="layerKey">所属するレイヤのレイヤKey</param>
    ''' <returns>作成したシェイプ</returns>
    ''' <remarks>
    ''' 値は初期状態でセットされています
    ''' </remarks>
    Public Shared Function CreateShapeExtension(shapes As SdoShapeCollection, shapeType As SdoShapeTypes, key As Integer, layerKey As Integer) As SdoShape
        Dim shape As SdoShape = Nothing

        ' Only the CADページ type is handled here, as a CadPageShape given Color.White; every other
        ' type goes to the standard factory.
        Select Case shapeType
            Case SdoShapeTypes.CADページ
                shape = New CadPageShape(shapes, key, layerKey, Color.White)
            Case Else
                shape = SdoShapeCollection.CreateShapeStandard(shapes, shapeType, key, layerKey)
        End Select

        Return shape
    End Function

End Class
