' Resolves named images for drawing: PNG files found under the configured picture folder, aliases
' with text or rotation applied, and top-view bitmaps rendered from shape lists built by
' UnitDxfManager. The constructor indexes file paths by lowercase name without loading them.
' GetImage then swaps each path for the loaded Image on first request, so _images holds a mix of
' path strings and Image objects. Top-view images are rendered on demand and cached in the same
' table under a key that includes the current colors. The constructor also syncs the template
' folder and creates the template cache that GetImageTemplate needs, and DispozeImages or Dispose
' empties both caches.
Imports System.IO
Imports Belnedex.DrawingObjects

Public Class ImageManager
    Implements IDisposable

    ''' <summary>
    ''' Key is a lowercase image name; the value starts as the PNG path string and becomes the
    ''' loaded Image once GetImage has handled that key, while top-view entries are stored as
    ''' bitmaps directly.
    ''' </summary>
    Private _images As Hashtable = Nothing
    Private _appConfig As AppConfig = Nothing

    ''' <summary>
    ''' Created on the first top-view request, reading from the DxfData2 folder beside the
    ''' application.
    ''' </summary>
    Private _unitDxfManager As UnitDxfManager


    ''' <summary>
    ''' Scale argument passed to UnitDxfConverter.CreateBitmap for every top-view bitmap.
    ''' </summary>
    Private ReadOnly _imageMillimeterParPixcel As Double = 0.5
    Public Sub New(ByVal appConfig As AppConfig)
        _images = New Hashtable
        _appConfig = appConfig
        ' Walks every subfolder of PicturePath at any depth; when two PNGs share a name, the first
        ' one enumerated is kept and later ones are skipped.
        For Each folder As String In Directory.GetDirectories(_appConfig.PicturePath, "*", SearchOption.AllDirectories)
            Dim filePaths As String() = Directory.GetFiles(folder)
            For Each filePath As String In filePaths
                If Path.GetExtension(filePath).ToLower() = ".png" Then
                    Try
                        If Not Images.ContainsKey(Path.GetFileNameWithoutExtension(filePath).ToLower) Then
                            _images.Add(Path.GetFileNameWithoutExtension(filePath).ToLower, filePath)
                        End If
                    Catch ex As Exception
                        ' A failing entry is reported and skipped, so one bad file does not stop
                        ' the indexing of the rest.
                        Dim message As String = filePath & vbCrLf & ex.Message
                        MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                End If
            Next
        Next

        ' Aliases copy the base entry's path string, so each alias later loads its own Image and
        ' GetImage can draw text on it or rotate it without touching the base image.
        _images.Add("digictrlinterface", _images("controller_base150x60"))
        _images.Add("acpowerinterface", _images("controller_base150x60"))
        Dim imgLeftBranch As Image = TryCast(_images("branchy_left"), Image)
        _images.Add("endcap_right", _images("endcap"))
        _images.Add("endcap_down", _images("endcap"))
        _images.Add("endcap_left", _images("endcap"))

        ' Runs after the field initializers, so the template directory fields are already set; it
        ' also creates _imageTemplates, which the template methods rely on.
        Me.InitImageTemplate()
    End Sub
    ''' <summary>
    ''' Disposes only entries already loaded as Images, and path strings are simply dropped;
    ''' afterwards plain names return the NoImage resource, while top-view names are rendered again
    ''' on request.
    ''' </summary>
    Public Sub DispozeImages()
        For Each img As Object In _images.Values
            If TypeOf (img) Is Image Then
                DirectCast(img, Image).Dispose()
            End If
        Next
        _images.Clear()

        If _imageTemplates IsNot Nothing Then
            For Each image As Object In _imageTemplates.Values
                If TypeOf (image) Is Image Then
                    DirectCast(image, Image).Dispose()
                End If
            Next
            _imageTemplates.Clear()
        End If

    End Sub

    ''' <summary>イメージデータ</summary>
    Public ReadOnly Property Images() As Hashtable
        Get
            Return _images
        End Get
    End Property

    ''' <summary>
    ''' 指定のイメージが存在しているかの確認
    ''' </summary>
    Public Function Contains(ByVal imageName As String) As Boolean
        ' Checks the key exactly as given, while keys are stored in lowercase; a name that is
        ' still a path string counts as present.
        Return _images.Contains(imageName)
    End Function

    Public Function GetImage(ByVal imageName As String) As Image
        Dim lowerName As String = imageName.ToLower
        ' A missing name falls back to a top-view render when it ends with @TopView (a
        ' case-sensitive check), passing the original casing on; anything else gets the NoImage
        ' resource.
        If _images.Contains(lowerName) = False Then
            If imageName.EndsWith("@TopView") Then
                Return GetTopViewImage(imageName)
            Else
                Return My.Resources.NoImage
            End If
        End If
        ' First request for a name: load the file, apply the alias-specific change, then store the
        ' Image in place of the path so later calls return the same instance.
        If TypeOf (_images(lowerName)) IsNot Image Then
            Dim image As Image = Image.FromFile(CStr(_images(lowerName)))
            Select Case lowerName
                Case "digictrlinterface"
                    SynthesisText(image, "デジタル" & vbCrLf & "入出力I/F")
                Case "acpowerinterface"
                    SynthesisText(image, "電力用" & vbCrLf & "I/F")
                Case "endcap_right"
                    ' Rotate90FlipNone turns clockwise, so right, down and left are the base
                    ' endcap turned 90, 180 and 270 degrees.
                    image.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Case "endcap_down"
                    image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Case "endcap_left"
                    image.RotateFlip(RotateFlipType.Rotate270FlipNone)
            End Select
            ' Tag records the lowercase key of the entry the Image belongs to.
            image.Tag = lowerName
            _images(lowerName) = image
        End If
        Return DirectCast(_images(lowerName), Image)
    End Function

    Private Sub SynthesisText(ByRef img As Image, ByVal text As String)

        ' Draws the text onto the image in place, in black at size 10, centered both ways inside a
        ' rectangle inset 2 pixels from each edge.
        Dim gr As Graphics = Graphics.FromImage(img)
        Dim rect As New RectangleF(2, 2, img.Width - 4, img.Height - 4)
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        Dim fn As Font = New Font("MS Pゴシック", 10)
        gr.DrawString(text, fn, Brushes.Black, rect, sf)

        fn.Dispose()
        sf.Dispose()
        gr.Dispose()
    End Sub

    ''' <summary>
    ''' Both colors are part of the top-view cache key, so changing either one makes later requests
    ''' render new bitmaps while the earlier ones stay cached.
    ''' </summary>
    Public Property TopViewBackColor() As Color = GlobalModule.SpgDrawingConfig.InitTopViewBackColor
    Public Property TopViewLineColor() As Color = GlobalModule.SpgDrawingConfig.InitTopViewLineColor
    ''' <summary>
    ''' 上面図のイメージ作成
    ''' </summary>
    ''' <param name="topViewImageName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTopViewImage(ByVal topViewImageName As String) As Image


        ' Strips the @TopView marker; for example "a<Tab>b@TopView" gives "a<Tab>b".
        Dim imageName As String = topViewImageName.Remove(topViewImageName.Length - "@TopView".Length())
        If String.IsNullOrWhiteSpace(imageName) Then
            Return My.Resources.NoImage
        End If

        ' The suffix holds both colors as ARGB integers; for example, an opaque white back and
        ' black line give " -1 -16777216".
        Dim suffix As String = " " & TopViewBackColor.ToArgb.ToString() & " " & TopViewLineColor.ToArgb.ToString()

        topViewImageName &= suffix

        If Me._images.Contains(topViewImageName) = False Then
            If Me._unitDxfManager Is Nothing Then
                Me._unitDxfManager = New UnitDxfManager(IO.Path.Combine(My.Application.Info.DirectoryPath, "DxfData2"))
            End If
            ' A tab-separated name means several units laid side by side: each part is rendered
            ' and cached under its own @TopView key, then copied left to right into one bitmap.
            If imageName.IndexOf(vbTab) >= 0 Then
                Dim imgNames As String() = imageName.Split(ControlChars.Tab)
                Dim imageList As New List(Of Bitmap)
                Dim width As Integer = 0
                Dim height As Integer = 0
                Dim pixelFormat As Imaging.PixelFormat = Imaging.PixelFormat.Format8bppIndexed

                For Each imgName As String In imgNames
                    Dim nameTemp As String = imgName & "@TopView" & suffix

                    If Me._images.Contains(nameTemp) = False Then
                        Dim sdoShapeList As SdoShapeList = Me._unitDxfManager.CreateUnitShapeListFromFileName(imgName)
                        ' Parts with no shape data are skipped and leave no gap in the combined
                        ' image.
                        If sdoShapeList Is Nothing Then
                            Continue For
                        End If

                        ' Before rendering, each shape drops its print-width items and takes the
                        ' top-view line color.
                        For Each shape As SdoShape In sdoShapeList
                            shape.LinePrintWidth.Items.Clear()
                            shape.LineColor = Me.TopViewLineColor
                            shape.Refresh()
                        Next

                        Me._images(nameTemp) = UnitDxfConverter.CreateBitmap(sdoShapeList, Me._imageMillimeterParPixcel, Me.TopViewBackColor)
                    End If

                    Dim tempImage As Bitmap = CType(Me._images(nameTemp), Bitmap)

                    If width = 0 Then
                        width += tempImage.Width
                    Else
                        width += tempImage.Width
                    End If
                    ' Width is the sum and height the maximum: parts of 100x40 and 60x50 give
                    ' 160x50, with the shorter part aligned to the top.
                    height = Math.Max(height, tempImage.Height)
                    ' Keeps the pixel format with the most bits per pixel seen so far, starting
                    ' from 8 bits.
                    If Image.GetPixelFormatSize(pixelFormat) < Image.GetPixelFormatSize(tempImage.PixelFormat) Then
                        pixelFormat = tempImage.PixelFormat
                    End If
                    imageList.Add(tempImage)
                Next
                ' When every part was skipped, nothing is cached, so the next request tries again.
                If imageList.Count = 0 Then
                    Return My.Resources.NoImage
                End If
                Dim combinedImage As New Bitmap(width, height, pixelFormat)

                Dim rc As New Rectangle()

                Using g As Graphics = Graphics.FromImage(combinedImage)
                    For Each i As Bitmap In imageList
                        rc.Width = i.Width
                        rc.Height = i.Height
                        g.DrawImage(i, rc, 0, 0, rc.Width, rc.Height, GraphicsUnit.Pixel)
                        ' Each next part starts at the right edge of the previous one.
                        rc.X = rc.Right
                    Next
                End Using

                ' Cached under the full key, including the tab list and color suffix, so the same
                ' combination is not rebuilt.
                Me._images(topViewImageName) = combinedImage
            Else
                ' Single-unit case: render one shape list directly, returning NoImage without
                ' caching when no shape data exists.
                Dim sdoShapeList As SdoShapeList = Me._unitDxfManager.CreateUnitShapeListFromFileName(imageName)
                If sdoShapeList Is Nothing Then
                    Return My.Resources.NoImage
                End If
                For Each shape As SdoShape In sdoShapeList
                    shape.LinePrintWidth.Items.Clear()
                    shape.LineColor = Me.TopViewLineColor
                    shape.Refresh()
                Next

                Me._images(topViewImageName) = UnitDxfConverter.CreateBitmap(sdoShapeList, Me._imageMillimeterParPixcel, Me.TopViewBackColor)
            End If

        End If

        Return CType(Me._images(topViewImageName), Image)


    End Function


#Region "イメージテンプレート関連"
    Private Const _imageTempRegionName As String = "Global"
    Private _imageTempDirectory As String = Path.Combine("InstDiagImageTemplates", _imageTempRegionName)
    Public ImageTempDefFolderName As String = Path.Combine("Default Image", _imageTempRegionName)

    Private Const _imageTempFolderName1 As String = "Selection Tool"
    Private Const _imageTempFolderName2 As String = "Image Template"
    Public ImageTempDirectory As String = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal), _imageTempFolderName1, _imageTempFolderName2)

    ''' <summary>テンプレート格納用Hashtable</summary>
    Private _imageTemplates As Hashtable = Nothing

    ''' <summary>
    ''' イメージテンプレートのパスを返す。(ファイルが無い場合空白)
    ''' </summary>
    Public Function GetImageTemplatePath(ByVal imagePath As String) As String
        ' Only the file name is used and the folder part of imagePath is ignored; the user's
        ' template folder is searched first, then its default subfolder, and an empty string means
        ' neither has the file.
        Dim imgName As String = System.IO.Path.GetFileName(imagePath)

        Dim tempPath As String = System.IO.Path.Combine(Me.ImageTempDirectory, imgName)
        If System.IO.File.Exists(tempPath) = False Then
            tempPath = System.IO.Path.Combine(Me.ImageTempDirectory, Me.ImageTempDefFolderName, imgName)
            If System.IO.File.Exists(tempPath) = False Then
                tempPath = ""
            End If
        End If
        Return tempPath
    End Function
    ''' <summary>
    ''' ユーザ用テンプレートデータを返す
    ''' </summary>
    ''' <param name="imagePath">画像パス</param>
    Public Function GetImageTemplate(ByVal imagePath As String) As Image

        Dim imageName As String = System.IO.Path.GetFileName(imagePath)

        ' Cached by file name only; a missing file or failed load is not cached, so the next call
        ' tries again.
        If Me._imageTemplates.ContainsKey(imageName) = False Then
            Dim filePath As String = Me.GetImageTemplatePath(imagePath)

            If String.IsNullOrWhiteSpace(filePath) Then
                Return Nothing
            End If


            Try
                ' Image.FromFile keeps the file open while the Image lives, and
                ' RemoveImageTemplate disposes it to release the file.
                Dim image As Image = System.Drawing.Image.FromFile(filePath)
                Me._imageTemplates.Add(imageName, image)
            Catch ex As Exception
                Return Nothing
            End Try

        End If

        Return CType(Me._imageTemplates(imageName), Image)
    End Function


    ''' <summary>
    ''' イメージテンプレートを初期化する
    ''' </summary>
    Private Sub InitImageTemplate()
        Me._imageTemplates = New Hashtable
        ' Mirrors the shipped templates from PicturePath into the user's default template folder:
        ' files missing or older there are copied, then files the source no longer has are
        ' deleted, so the folder matches the source by name.
        Dim tempDir As String = Path.Combine(_appConfig.PicturePath, _imageTempDirectory)
        Dim dir As String = Path.Combine(Me.ImageTempDirectory, Me.ImageTempDefFolderName)
        If Directory.Exists(tempDir) Then

            If Directory.Exists(dir) = False Then
                ' 動作に必要なフォルダー及びファイルが存在しない場合の処理
                Directory.CreateDirectory(dir)
            End If
            dir &= System.IO.Path.DirectorySeparatorChar
            ' Any I/O error ends the sync silently, possibly part way through.
            Try
                Dim filesTemp As String() = Directory.GetFiles(tempDir)
                Dim files As New List(Of String)
                For Each fileTemp As String In filesTemp
                    Dim destFile As String = dir & Path.GetFileName(fileTemp)

                    ' For example, a source file written later than its copy is copied again,
                    ' overwriting the old one.
                    If File.Exists(destFile) = False OrElse File.GetLastWriteTime(fileTemp) > File.GetLastWriteTime(destFile) Then
                        File.Copy(fileTemp, destFile, True)
                    End If
                    files.Add(Path.GetFileName(fileTemp))
                Next
                For Each f As String In Directory.GetFiles(dir)
                    If files.Contains(Path.GetFileName(f)) = False Then
                        File.Delete(f)
                    End If
                Next
            Catch ex As Exception
            End Try

        End If

    End Sub

    Public Sub RemoveImageTemplate(ByVal imagePath As String)
        Dim imageName As String = System.IO.Path.GetFileName(imagePath)
        ' Disposing before removing releases the image, and the next GetImageTemplate for this
        ' name loads it again from disk.
        If Me._imageTemplates.ContainsKey(imageName) Then
            DirectCast(Me._imageTemplates(imageName), Image).Dispose()
            Me._imageTemplates.Remove(imageName)
        End If
    End Sub
#End Region



#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Later calls do nothing; the tables are cleared and set to Nothing, so the other members
        ' cannot be used afterwards.
        If Not Me.disposedValue Then
            If disposing Then

                _images.Clear()
                _images = Nothing

                _imageTemplates.Clear()
                _imageTemplates = Nothing

            End If

        End If
        Me.disposedValue = True

    End Sub

#Region " IDisposable Support "
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' このコードは変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) メソッドに記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

End Class
