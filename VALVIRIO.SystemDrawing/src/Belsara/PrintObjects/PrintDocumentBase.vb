Imports VALVIRIO.SystemDrawing
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports VALVIRIO.SystemDrawing.Model
Imports C1.C1Pdf

Namespace Global.Belsara.PrintObjects
''' <summary>
''' Base for printed documents: subclasses draw each page in PrintPageEventHandler, and this class
''' routes pages to the printer, the preview or a C1PdfDocument according to OutputMode.
''' </summary>
Friend MustInherit Class PrintDocumentBase
    '=========================================================================================================
#Region " enum and structure definition "
    ''' <summary>
    ''' output mode
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum OutputModes As Integer
        ''' <summary>
        ''' The values start at 0 in the order listed; reordering them changes any stored Integer
        ''' value.
        ''' </summary>
        Print = 0
        Preview
        PDF
    End Enum
    ''' <summary>
    ''' column infomation
    ''' </summary>
    ''' <remarks></remarks>
    Protected Structure ColumnInfo
        Public Left As Single
        Public Width As Single
        Public Right As Single
        Public Center As Single
        ''' <summary>
        ''' Right and Center are computed once, so changing Left or Width afterwards leaves them
        ''' stale.
        ''' </summary>
        Public Sub New(leftValue As Single, widthValue As Single)
            Me.Left = leftValue
            Me.Width = widthValue
            Me.Right = leftValue + widthValue
            Me.Center = leftValue + (Me.Width / 2)
        End Sub
    End Structure
    'Alignment(8 points)
    ''' <summary>
    ''' Alignment(8 points)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Enum DrawTextBoxAlignIDs As Integer
        LeftTop = 0
        LeftMiddle
        LeftBottom
        CenterTop
        CenterMiddle
        CenterBottom
        RightTop
        RightMiddle
        RightBottom
    End Enum
    ''' <summary>
    '''  Align the text
    ''' </summary>
    Protected Enum TextAlignKeys As Integer
        Left = 0
        Center
        Right
    End Enum
#End Region
    '=========================================================================================================
#Region " declare variables "
    ''' <summary>
    ''' pageCount Event handler
    ''' </summary>
    ''' <remarks></remarks>
    Public Event RefreshPageCount(pageCount As Integer)
    ''' <summary>
    ''' pen for line
    ''' </summary>
    ''' <remarks></remarks>
    Protected _linePen As Pen = Nothing
    ''' <summary>
    ''' root instance
    ''' </summary>
    ''' <remarks></remarks>
    Protected _root As Root
    ''' <summary>
    ''' root document
    ''' </summary>
    ''' <remarks></remarks>
    Protected _document As Document = Nothing
    ''' <summary>
    ''' print Document Is used for print
    ''' </summary>
    ''' <remarks></remarks>
    Protected WithEvents _pd As PrintDocument = Nothing
    ''' <summary>
    ''' Report PDF document
    ''' </summary>
    Protected _pdfDocument As C1.C1Pdf.C1PdfDocument = Nothing
    ''' <summary>
    ''' Mono difference (as GlobalModule.ChartCannotDraw): libgdiplus records nothing into a Metafile
    ''' made from an HDC, so a PDF page is drawn into a bitmap instead.
    ''' </summary>
    Private Shared ReadOnly MetafileCannotRecord As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
    ''' <summary>
    ''' a unit size (commonly 40.0*40.0)
    ''' </summary>
    ''' <remarks></remarks>
    Protected _unitSize As New Size(40, 40)
    ''' <summary>
    ''' Output Mode
    ''' </summary>
    ''' <remarks></remarks>
    Protected _outputMode As OutputModes = OutputModes.Print
    ''' <summary>
    ''' title font
    ''' </summary>
    ''' <remarks></remarks>
    Protected _titleFont As Font = Nothing
    ''' <summary>
    ''' normal font
    ''' </summary>
    ''' <remarks></remarks>
    Protected _normalFont As Font = Nothing
    ''' <summary>
    ''' page number
    ''' </summary>
    ''' <remarks></remarks>
    Protected _pageNumber As Integer = 0
    ''' <summary>
    ''' print page event
    ''' </summary>
    ''' <param name="sender">sender object</param>
    ''' <param name="e">the PrintPageEventArgs instance</param>
    ''' <remarks></remarks>
    Protected MustOverride Sub PrintPageEventHandler(sender As Object, e As PrintPageEventArgs)
#End Region
    '=========================================================================================================
#Region " covert unit "
    ''' <summary>
    ''' transform miriMeter to miriInch
    ''' </summary>
    ''' <param name="miriMeterValue">value</param>
    ''' <returns>the miriInchi value</returns>
    ''' <remarks></remarks>
    Private Function MMeterToMInch(miriMeterValue As Integer) As Integer
        ' Millimetres to hundredths of an inch, the unit of Margins; 10 mm gives 39.37, stored as
        ' 39 because the result is rounded to an Integer.
        Return miriMeterValue * 3.937
    End Function
    ''' <summary>
    ''' transform miriInchi to miriMeter
    ''' </summary>
    ''' <param name="miriInchiValue">value</param>
    ''' <returns>the miriMeter value</returns>
    ''' <remarks></remarks>
    Private Function MInchToMMeter(miriInchiValue As Integer) As Integer
        ' Hundredths of an inch back to millimetres; 39 gives 9.906, returned as 10, so whole
        ' millimetre values survive a set and get.
        Return miriInchiValue * 25.4 / 100
    End Function
#End Region
    '=========================================================================================================
#Region " initialize and finalize methods "
    ''' <summary>
    ''' get font Rate
    ''' </summary>
    ''' <returns>the rate</returns>
    ''' <remarks></remarks>
    Protected Function GetFontRate() As Single
        Dim rate As Single
        ' Rates are relative to A3 at 1.0; any paper size not listed uses the A4 rate.
        Select Case _document.PrintSetting.PaperSize
            Case PaperKind.A3
                rate = 1.0F
            Case PaperKind.A4
                rate = 0.71F
            Case PaperKind.B4
                rate = 0.87F
            Case PaperKind.B5
                rate = 0.61F
            Case Else
                rate = 0.71F

        End Select

        Return rate
    End Function
    ''' <summary>
    ''' initialize Class
    ''' </summary>
    ''' <param name="root">the root instance</param>
    ''' <remarks></remarks>
    Public Sub New(root As Root, Optional documentName As String = "")
        'get a instance of Root
        Me._root = root
        'get Root's Document instance
        Me._document = Me._root.ActiveDocument
        'print document
        Me._pd = New PrintDocument()
        ' A Nothing name also compares equal to "" in Visual Basic, so it gets the default title
        ' too.
        If documentName = "" Then
            Me._pd.DocumentName = "non title"
        Else
            Me._pd.DocumentName = documentName
        End If

        ' The shared Pens.Black cannot be changed, so a clone is taken before the width is set;
        ' width 0 draws the thinnest line the device allows at any scale.
        Me._linePen = DirectCast(Pens.Black.Clone(), Pen)
        Me._linePen.Width = 0
    End Sub
    ''' <summary>
    ''' reset a class
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Reset()
        Me._pageNumber = 0
    End Sub
#End Region
    '=========================================================================================================
#Region " public method "
    ''' <summary>
    ''' print this class
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Print()
        Me._pd.Print()
    End Sub
    ''' <summary>
    ''' Output Page Number
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PageCount() As Integer
        Get
            Return Me._pageNumber
        End Get
    End Property
    ''' <summary>
    ''' get the title
    ''' </summary>
    ''' <returns>the title</returns>
    ''' <remarks></remarks>
    Public Shadows Function [ToString]() As String
        Return Me._pd.DocumentName
    End Function
    ''' <summary>
    ''' get or set document name
    ''' </summary>
    ''' <value>the value to be set</value>
    ''' <returns>document name </returns>
    ''' <remarks></remarks>
    Public Property DocumentName() As String
        Get
            Return Me._pd.DocumentName
        End Get
        Set(ByVal value As String)
            Me._pd.DocumentName = value
        End Set
    End Property
    ''' <summary>
    ''' get drawing området
    ''' </summary>
    ''' <param name="e">e from PrintPageEventArgs</param>
    ''' <returns>the area</returns>
    ''' <remarks></remarks>
    Public Function GetDrawArea(e As PrintPageEventArgs) As RectangleF
        Dim _useArea As RectangleF
        ' In every mode the area returned equals the margin bounds, in hundredths of an inch.
        If Me._outputMode = OutputModes.Preview Then
            _useArea = e.MarginBounds
        Else
            _useArea = New RectangleF(e.MarginBounds.Left, e.MarginBounds.Top, e.MarginBounds.Width, e.MarginBounds.Height)
        End If

        Return _useArea
    End Function
    ''' <summary>
    ''' Output Margin Set
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Margins() As Margins
        Get
            ' Margins takes its arguments as left, right, top, bottom, not in clockwise order.
            Return New Margins(MInchToMMeter(Me._pd.DefaultPageSettings.Margins.Left), MInchToMMeter(Me._pd.DefaultPageSettings.Margins.Right), _
                                 MInchToMMeter(Me._pd.DefaultPageSettings.Margins.Top), MInchToMMeter(Me._pd.DefaultPageSettings.Margins.Bottom))
        End Get
        Set(ByVal value As Margins)
            Me._pd.DefaultPageSettings.Margins = New Margins(MMeterToMInch(value.Left), MMeterToMInch(value.Right), _
                                                         MMeterToMInch(value.Top), MMeterToMInch(value.Bottom))
        End Set
    End Property
    ''' <summary>
    ''' Output Margin Left
    ''' </summary>
    ''' <value>the value to be set</value>
    ''' <returns>the value get</returns>
    ''' <remarks></remarks>
    Public Property MarginLeft() As Integer
        Get
            Return MInchToMMeter(Me._pd.DefaultPageSettings.Margins.Left)
        End Get
        Set(ByVal value As Integer)
            Me._pd.DefaultPageSettings.Margins.Left = MMeterToMInch(value)
        End Set
    End Property
    ''' <summary>
    ''' Output Margin Top
    ''' </summary>
    ''' <value>the value to be set</value>
    ''' <returns>the value get</returns>
    ''' <remarks></remarks>
    Public Property MarginTop() As Integer
        Get
            Return MInchToMMeter(Me._pd.DefaultPageSettings.Margins.Top)
        End Get
        Set(ByVal value As Integer)
            Me._pd.DefaultPageSettings.Margins.Top = MMeterToMInch(value)
        End Set
    End Property
    ''' <summary>
    ''' Output Margin Right
    ''' </summary>
    ''' <value>the value to be set</value>
    ''' <returns>the value get</returns>
    ''' <remarks></remarks>
    Public Property MarginRight() As Integer
        Get
            Return MInchToMMeter(Me._pd.DefaultPageSettings.Margins.Right)
        End Get
        Set(ByVal value As Integer)
            Me._pd.DefaultPageSettings.Margins.Right = MMeterToMInch(value)
        End Set
    End Property
    ''' <summary>
    ''' Output Margin Bottom
    ''' </summary>
    ''' <value>the value to be set</value>
    ''' <returns>the value get</returns>
    ''' <remarks></remarks>
    Public Property MarginBottom() As Integer
        Get
            Return MInchToMMeter(Me._pd.DefaultPageSettings.Margins.Bottom)
        End Get
        Set(ByVal value As Integer)
            Me._pd.DefaultPageSettings.Margins.Bottom = MMeterToMInch(value)
        End Set
    End Property
    ''' <summary>
    ''' get the PrintDocument
    ''' </summary>
    ''' <value></value>
    ''' <returns>the PrintDocument</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PrintDocument() As PrintDocument
        Get
            Return Me._pd
        End Get
    End Property

    ''' <summary>
    ''' Unlike Reset, this cannot be overridden, so subclass state added in a Reset override is not
    ''' cleared here.
    ''' </summary>
    Public Sub ResetPageCount()
        _pageNumber = 0
    End Sub

    Public Property OutputMode() As OutputModes
        Get
            Return Me._outputMode
        End Get
        Set(value As OutputModes)
            ' PrintPage reads this on every page, so it should be set before Print is called.
            Me._outputMode = value
        End Set
    End Property
    ''' <summary>
    ''' Report PDF Document
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PdfDocument() As C1.C1Pdf.C1PdfDocument
        Get
            Return Me._pdfDocument
        End Get
        Set(value As C1.C1Pdf.C1PdfDocument)
            Me._pdfDocument = value
        End Set
    End Property
    ''' <summary>
    ''' Page Count Refresh
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub PerformPageCountRefresh()
        ' Raises the event with the current count; it has no effect on the count itself.
        RaiseEvent RefreshPageCount(Me._pageNumber)
    End Sub
#End Region
    '=========================================================================================================
#Region " private method "
    ''' <summary>
    ''' draw center
    ''' </summary>
    ''' <param name="gra">graphic object</param>
    ''' <param name="text">the text to dawing</param>
    ''' <param name="useFont">font to use</param>
    ''' <param name="useBrush">brush to use</param>
    ''' <param name="pt">the point to drawing</param>
    ''' <remarks></remarks>
    Protected Sub DrawTextCenter(gra As Graphics, text As String, useFont As Font, useBrush As Brush, pt As PointF)
        Dim rc As SizeF = gra.MeasureString(text, useFont)
        ' pt is the centre of the measured text box, not its top-left corner.
        gra.DrawString(text, useFont, useBrush, pt.X - rc.Width * 0.5F, pt.Y - rc.Height * 0.5F)
    End Sub
    ''' <summary>
    ''' draw rectangle
    ''' </summary>
    ''' <param name="gra">graphic object</param>
    ''' <param name="text">the text to dawing</param>
    ''' <param name="useFont">font to use</param>
    ''' <param name="useBrush">brush to use</param>
    ''' <param name="rc">the rect area</param>
    ''' <param name="align">text alignment</param>
    ''' <remarks></remarks>
    Protected Sub DrawBoxAlignedText(gra As Graphics, text As String, useFont As Font, useBrush As Brush, rc As RectangleF, align As DrawTextBoxAlignIDs)
        With gra
            Dim szTxt As SizeF = .MeasureString(text, useFont)

            Dim pt As PointF
            Select Case align
                Case DrawTextBoxAlignIDs.LeftTop, DrawTextBoxAlignIDs.LeftMiddle, DrawTextBoxAlignIDs.LeftBottom
                    pt.X = rc.Left
                Case DrawTextBoxAlignIDs.CenterTop, DrawTextBoxAlignIDs.CenterMiddle, DrawTextBoxAlignIDs.CenterBottom
                    ' The text is centred in the box; with Left 100, Width 200 and a text width of
                    ' 50, X is 175. Text wider than the box is not clipped.
                    pt.X = rc.Left + rc.Width * 0.5F - szTxt.Width * 0.5F
                Case DrawTextBoxAlignIDs.RightTop, DrawTextBoxAlignIDs.RightMiddle, DrawTextBoxAlignIDs.RightBottom
                    pt.X = rc.Right - szTxt.Width
            End Select
            Select Case align
                Case DrawTextBoxAlignIDs.LeftTop, DrawTextBoxAlignIDs.CenterTop, DrawTextBoxAlignIDs.RightTop
                    pt.Y = rc.Top
                Case DrawTextBoxAlignIDs.LeftMiddle, DrawTextBoxAlignIDs.CenterMiddle, DrawTextBoxAlignIDs.RightMiddle
                    ' Vertical centring uses the measured height, which includes the font's line
                    ' spacing, so glyphs can look slightly off centre.
                    pt.Y = rc.Top + rc.Height * 0.5F - szTxt.Height * 0.5F
                Case DrawTextBoxAlignIDs.LeftBottom, DrawTextBoxAlignIDs.CenterBottom, DrawTextBoxAlignIDs.RightBottom
                    pt.Y = rc.Bottom - szTxt.Height
            End Select

            'text
            .DrawString(text, useFont, useBrush, pt.X, pt.Y)
        End With
    End Sub
    ''' <summary>
    ''' draw image from recource
    ''' </summary>
    ''' <param name="gra">graphic object</param>
    ''' <param name="imageName">image name</param>
    ''' <param name="x">position x</param>
    ''' <param name="y">position y</param>
    ''' <remarks></remarks>
    Protected Sub DrawImageFromRecource(gra As Graphics, imageName As String, x As Integer, y As Integer)
        With gra
            Dim img As Image = Me._root.ImageManager.GetImage(imageName)

            'Calculate the size
            Dim saveW, saveH As Integer
            ' The longer side is scaled to the unit size and the aspect ratio is kept; an 80 x 20
            ' image is drawn 40 x 10, and a square image takes the height branch.
            If (img.Width > img.Height) Then
                saveW = Me._unitSize.Width
                saveH = CInt(saveW * img.Height / img.Width)
            Else
                saveH = Me._unitSize.Height
                saveW = CInt(saveH * img.Width / img.Height)
            End If

            'Draw Image
            .DrawImage(img, CInt(x - (saveW * 0.5F)), CInt(y - (saveH * 0.5F)), saveW, saveH)

        End With
    End Sub
#End Region
    '=========================================================================================================
    Private Sub _pd_PrintPage(sender As Object, e As PrintPageEventArgs) Handles _pd.PrintPage
        ' If not PDF, call PrintPageEventHandler(override)
        If _outputMode <> OutputModes.PDF Then
            PrintPageEventHandler(sender, e)

            Return
        End If

        ' If PdfDocument is set...
        If _pdfDocument IsNot Nothing Then

            ' PageBounds is in hundredths of an inch, so dividing by 100 gives inches to match
            ' MetafileFrameUnit.Inch; an A4 page of 827 x 1169 becomes 8.27 x 11.69.
            Dim mfrec = New RectangleF(CSng(e.PageBounds.X) / 100, CSng(e.PageBounds.Y) / 100, _
                                       CSng(e.PageBounds.Width) / 100, CSng(e.PageBounds.Height) / 100)
            ' Mono difference: Mono's PageBounds stay upright on a landscape page (its MarginBounds turn).
            If e.PageSettings.Landscape AndAlso mfrec.Width < mfrec.Height Then mfrec = New RectangleF(mfrec.Y, mfrec.X, mfrec.Height, mfrec.Width)

            'make a metafile and use as graphics object adrawing
            Dim hdc = CType(e.Graphics.GetHdc(), IntPtr)
            ' The metafile takes its reference resolution from the printer's HDC, so text measured
            ' on it matches what the page handler would measure on the printer.
            ' Under Mono the page is a white bitmap of the page's size, a pixel to the hundredth of an
            ' inch the handler draws in (libgdiplus takes no page scale and draws text in pixels).
            Dim mf As Image = If(MetafileCannotRecord, New Bitmap(CInt(mfrec.Width * 100), CInt(mfrec.Height * 100)), New Metafile(hdc, mfrec, MetafileFrameUnit.Inch))
            ' GetHdc locks the Graphics, so the HDC is released before any further drawing on it.
            e.Graphics.ReleaseHdc(hdc)
            If MetafileCannotRecord Then CType(mf, Bitmap).SetResolution(100, 100)
            Dim gr As Graphics = Graphics.FromImage(mf)
            If MetafileCannotRecord Then gr.Clear(Color.White)

            'setup PrintPageEventArgs with the metafile
            Dim ex As New PrintPageEventArgs(gr, e.MarginBounds, e.PageBounds, e.PageSettings)

            'call the user code
            PrintPageEventHandler(sender, ex)
            ' HasMorePages and Cancel are copied back from the substitute arguments, otherwise the
            ' print loop would stop after one page and ignore a cancel.
            e.HasMorePages = ex.HasMorePages
            e.Cancel = ex.Cancel

            'release the graphics object and add a new page to the PdfDocument
            gr.Dispose()
            ' gr is disposed first so the metafile recording is complete before it is drawn into
            ' the PDF.
            _pdfDocument.NewPage()
            ' 72 points per inch, so 8.27 x 11.69 inches gives a 595.44 x 841.68 point page.
            _pdfDocument.PageSize = New SizeF(mfrec.Width * 72, mfrec.Height * 72)

            'draw the metafile into the C1PdfDocument
            _pdfDocument.DrawImage(mf, _pdfDocument.PageRectangle)
            mf.Dispose()
        End If
    End Sub

End Class
End Namespace
