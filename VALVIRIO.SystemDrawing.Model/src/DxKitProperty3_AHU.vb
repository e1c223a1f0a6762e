''' <summary>
''' DxKitProperty3_AHU
''' </summary>
Public Class DxKitProperty3_AHU
    Inherits DialogBaseBase

    ''' <summary>
    ''' Image Full Path
    ''' </summary>
    Private _imageFullPath As String = ""
    ''' <summary>
    ''' Image Name
    ''' </summary>
    Private _imageName As String = ""
    ''' <summary>
    ''' Temp Image
    ''' </summary>
    Private _tempImage As Image = Nothing
    ''' <summary>
    ''' Width
    ''' </summary>
    Private _width As Single = 0.0!
    ''' <summary>
    ''' Height
    ''' </summary>
    Private _height As Single = 0.0!
    ''' <summary>
    ''' Document
    ''' </summary>
    Private _document As Document = Nothing
    ''' <summary>
    ''' Event Cancel
    ''' </summary>
    Private _eventCancel As Boolean = False

    ''' <summary>
    ''' Image Full Path
    ''' </summary>
    Public ReadOnly Property ImageFullPath As String
        Get
            Return _imageFullPath
        End Get
    End Property

    ''' <summary>
    ''' Image Name
    ''' </summary>
    Public ReadOnly Property ImageName As String
        Get
            Return _imageName
        End Get
    End Property

    ''' <summary>
    ''' Temp Image
    ''' </summary>
    Public ReadOnly Property TempImage As Image
        Get
            Return _tempImage
        End Get
    End Property

    ''' <summary>
    ''' Size X
    ''' </summary>
    Public ReadOnly Property SizeX As Single
        Get
            Return _width
        End Get
    End Property

    ''' <summary>
    ''' Size Y
    ''' </summary>
    Public ReadOnly Property SizeY As Single
        Get
            ' This holds the height computed by the last paint; until an image has been painted,
            ' it is the ht passed to the constructor.
            Return _height
        End Get
    End Property

    ''' <summary>
    ''' [Constructor]
    ''' </summary>
    ''' <param name="doc">Document</param>
    ''' <param name="imageName">Image Name</param>
    ''' <param name="fullpath">Full Path</param>
    ''' <param name="wi">Width</param>
    ''' <param name="ht">Height</param>
    Public Sub New(doc As Document, imageName As String, fullpath As String, wi As Single, ht As Single)

        ' This suppresses ValueChanged while the form and its numeric control are being set up.
        _eventCancel = True

        Me.InitializeComponent()

        Me._previewPicture.BackColor = Color.White
        Me._document = doc
        Me._imageName = imageName
        Me._width = wi
        Me._height = ht
        If (fullpath.Length > 0) Then
            Me._imageFullPath = fullpath
            If (System.IO.File.Exists(Me._imageFullPath)) Then
                Me._tempImage = System.Drawing.Image.FromFile(Me._imageFullPath)
            End If
        End If

        _eventCancel = False
    End Sub

    ''' <summary>
    ''' Paint Preview Picture
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">A PaintEventArgs object that contains the event data.</param>
    Private Sub prevPaint(sender As Object, e As PaintEventArgs) Handles _previewPicture.Paint

        ' Wi and Ht are the 240 x 160 preview box scaled by param; the frame and the centring use
        ' these scaled sizes.
        Dim param As Double = HighDpiInitialize.EnvDpiPar96Dpi
        Dim Wi As Double = 240 * param
        Dim Ht As Double = 160 * param
        ' With no image name, the default picture is shown, the width is fixed at the numeric
        ' maximum (240) and the adjustment is disabled.
        If (Me._imageName.Length = 0) Then
            ' Setting Value here would raise ValueChanged, whose Refresh repaints and re-enters
            ' this handler; the flag stops that loop.
            _eventCancel = True

            Me._adjustGroup.Enabled = False
            _width = CType(Me._sizeXNumeric.Maximum, Single)
            Me._sizeXNumeric.Value = CType(_width, Decimal)

            _eventCancel = False

            Dim tpx As Image = Me._document.ImageManager.GetImage("ahuimage2021")
            e.Graphics.DrawImage(tpx, 0, 0, CType(Wi, Integer), CType(Ht, Integer))
        ElseIf (Me._tempImage IsNot Nothing) Then
            _eventCancel = True

            Me._adjustGroup.Enabled = True

            ' The height follows the image's aspect ratio and is capped at 154, in which case the
            ' width is recomputed from the cap. Example: a 400 x 300 image at width 240 gives rate
            ' 0.75 and height 180, so the height becomes 154 and the width becomes Round(205.33) =
            ' 205.
            Dim rate As Double = CDbl(Me._tempImage.Height) / CDbl(Me._tempImage.Width)
            Me._height = CType(System.Math.Round(Me._width * rate, 0, MidpointRounding.AwayFromZero), Single)
            If (Me._height > 154) Then
                Me._height = 154
                Me._width = CType(System.Math.Round(Me._height / rate, 0, MidpointRounding.AwayFromZero), Single)
            End If
            ' This writes back the width, which the 154 cap may have lowered below the value the
            ' user chose.
            Me._sizeXNumeric.Value = CType(Me._width, Decimal)
            Dim WiD As Integer = CType(Me._width * param, Integer)
            Dim HtD As Integer = CType(Me._height * param, Integer)
            ' This centres the scaled image in the box. At param 1 with 205 x 154: X = 120 -
            ' 102.5, Y = 80 - 77 = 3.
            Dim X As Integer = CType((Wi / 2) - (WiD / 2), Integer)
            Dim Y As Integer = CType((Ht / 2) - (HtD / 2), Integer)
            _eventCancel = False

            e.Graphics.DrawImage(Me._tempImage, X, Y, WiD, HtD)
        End If

        ' The frame is drawn even when neither branch above draws an image.
        Using myPen As New System.Drawing.Pen(DxKitProperty3.DrawConst.ColorGas, 3)
            e.Graphics.DrawRectangle(myPen, New Rectangle(1, 1, CType(Wi - 3, Integer), CType(Ht - 3, Integer)))
        End Using
    End Sub

    ''' <summary>
    ''' Select File Button Click
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">An EventArgs that contains the event data.</param>
    Private Sub _selectFileButton_Click(sender As Object, e As System.EventArgs) Handles _selectFileButton.Click

        Dim ofd As New OpenFileDialog()
        ofd.Multiselect = False
        ofd.Filter = "All File (*.bmp;*.jpg;*.png)|*.bmp;*.jpg;*.png|Image File (*.bmp;*.jpg;*.png)|*.bmp;*.jpg;*.png"

        If (ofd.ShowDialog() = DialogResult.OK) Then
            Me._imageFullPath = ofd.FileName
            If (IO.File.Exists(Me._imageFullPath)) Then
                Select Case IO.Path.GetExtension(Me._imageFullPath).ToLower()
                    Case ".bmp", ".jpg", ".png"
                        Me._imageName = ofd.SafeFileName
                        Dim oldImage As Image = Me._tempImage
                        Me._tempImage = System.Drawing.Image.FromFile(Me._imageFullPath)
                        If (oldImage IsNot Nothing) Then oldImage.Dispose()
                        If (Me._tempImage IsNot Nothing) Then
                            ' A new image starts at the maximum width; the next paint shrinks it
                            ' if the height would exceed 154.
                            Me._width = CType(Me._sizeXNumeric.Maximum, Single)
                            Me._previewPicture.Refresh()
                        End If
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Size Numeric Changed
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">An EventArgs that contains the event data.</param>
    Private Sub _sizeNumeric_ValueChanged(sender As Object, e As System.EventArgs) Handles _sizeXNumeric.ValueChanged
        If (_eventCancel) Then
            Exit Sub
        End If
        ' The paint handler derives the height from this width and may reduce the width again.
        Me._width = CType(Me._sizeXNumeric.Value, Single)
        Me._previewPicture.Refresh()
    End Sub

    ''' <summary>
    ''' Click OK Button
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">An EventArgs that contains the event data.</param>
    Private Sub _okButton_Click(sender As Object, e As System.EventArgs) Handles _okButton.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Click Cancel Button
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">An EventArgs that contains the event data.</param>
    Private Sub _cancelButton_Click(sender As Object, e As System.EventArgs) Handles _cancelButton.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
