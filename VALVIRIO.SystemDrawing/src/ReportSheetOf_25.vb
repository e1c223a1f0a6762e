' Produces a report sheet that shows one system diagram print item as an image together with its
' name. The constructor reads the print item's orientation, which chooses the template sheet and
' the page row count. UpdateSheet writes the title, initializes the sheet and, outside PDF mode,
' renders the item through GetImage and GetPage. Nothing is written unless IsOutput is set, and
' GetPageCnt reports 1 or 0 pages from the same flag.
Option Explicit On

Imports Belnedex.DrawingObjects
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model

Public Class ReportSheetOf_25
    Inherits ReportSheet

    ''' <summary>
    ''' Not a constant, because the constructor sets it to 42 for landscape or 62 for portrait
    ''' before UpdateSheet passes it to InitializeSheet.
    ''' </summary>
    Private _PageRowCnt As Integer = 42

    Private Const _HeadRowCnt As Integer = 5

    Private _root As SystemDrawing.Root = Nothing

    ''' <summary>
    ''' Defaults to False, so UpdateSheet and GetPageCnt produce nothing until a caller sets it.
    ''' </summary>
    Private _IsOutput As Boolean = False
    Public Property IsOutput() As Boolean
        Get
            Return _IsOutput
        End Get
        Set(ByVal Value As Boolean)
            _IsOutput = Value
        End Set
    End Property


    Private Enum Ckey
        Name = 1001
        ImageStart = 1002
        ImageEnd = 1003
    End Enum
    Private Enum TitleCkey
        Title001 = 1
        Title10001 = 10001
    End Enum
    Public Sub New(ByVal root As SystemDrawing.Root, ByVal pi As SystemDrawing.Model.SystemDiaglamPrintItem, ByVal document As Model.Document, ByVal pageNumber As PageNumber)
        MyBase.New(document, pageNumber)
        Me._root = root

        ' The sheet holds exactly this one print item, which is read back later as _piList(0).
        Me._piList.Clear()
        Me._piList.Add(pi)

        Me._isDraw = True

        If pi.Orientation = SystemDrawing.Model.SystemDiaglamPrintItem.OrientationMode.Landscape Then
            Me.Orientation = OrientationMode.Landscape

            Me.BaseSheetName = Me.GetSheetName(25)

            Me._PageRowCnt = 42

        Else
            Me.Orientation = OrientationMode.Portrait

            Me.BaseSheetName = Me.GetSheetName(26)

            Me._PageRowCnt = 62

        End If

        Me.GetTitleName(25, "")

        Me.IndexName = Me.GetString("D0053F0042").Trim()
        ' For print item text "A", SubIndexName becomes "A " plus the index string and the sheet
        ' name becomes "A_" plus the index string.
        Me.SubIndexName = pi.Text + " " + Me.IndexName
        Me._sheetName = pi.Text + "_" + Me.IndexName

    End Sub

    Public Overrides Function UpdateSheet(ByVal exSheet As ExSheet) As Boolean
        MyBase.Mode = Modes.Output

        If Me.IsOutput = False Then
            Return False
        End If

        Me.setSheetTitle(exSheet)

        MyBase.InitializeSheet(exSheet, Me._PageRowCnt, _HeadRowCnt)

        If MyBase.ProcessingMode <> OutputMode.PDF Then
            exSheet.SetValue(Ckey.Name, MyBase.OffsetRow, 0, Me._piList(0).Text)

            ' The bitmap is disposed as soon as it has been placed on the sheet.
            Dim image As System.Drawing.Bitmap = Me.GetImage(Me._piList(0))

            MyBase.SetImage(exSheet, Ckey.ImageStart, Ckey.ImageEnd, MyBase.OffsetRow, image, True)

            image.Dispose()
        End If

        Return True

    End Function

    Public Overrides Function GetPageCnt(ByVal exSheet As ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer

        If Me.IsOutput Then
            MyBase.PrePageCnt = 1
        Else
            MyBase.PrePageCnt = 0
        End If

        Return Me.PrePageCnt

    End Function

    ''' <summary>
    ''' Renders the diagram page to a bitmap bounded by the rectangle of its shapes, then disposes
    ''' the page because only the bitmap is kept.
    ''' </summary>
    Private Function GetImage(ByVal pi As SystemDrawing.Model.SystemDiaglamPrintItem) As System.Drawing.Bitmap

        '新しいPageの作成
        Dim page As SdoPage = Me.GetPage(pi)

        Dim image As Bitmap = MyBase.GetPageImage(page, GetShapesRect(page.Shapes, Nothing))

        page.Dispose()
        page = Nothing

        Return image

    End Function

    Public Overrides Function GetPage(ByVal pi As SystemDrawing.Model.SystemDiaglamPrintItem) As Belnedex.DrawingObjects.SdoPage

        ' The diagram is built in a wrapper over the root, with the document's first tubing system
        ' as the active system. BlockCount is set before InitializeSdoPage, and the print item
        ' creates its shapes on the initialized page.
        Dim wrapper As PrintItemEditSdoWrapper = New PrintItemEditSdoWrapper(Me._root)

        Dim ts As Model.TubingSystem = Me._document.TubingSystems.ItemAt(0)

        Dim diagram As SdoPage = wrapper.AddSdoPage(New Panel)

        wrapper.ActiveSystem = ts

        wrapper.RefreshDrawArea(diagram)


        wrapper.BlockCount = pi.BlockCount
        wrapper.InitializeSdoPage(diagram)

        pi.InitShapes(diagram.Shapes, diagram)


        ' Only text shapes that are children of group shapes and whose Tag is a Model.Comment are
        ' changed: each gets a fill in the paper color and is refreshed with it.
        For Each s As SdoShape In diagram.Shapes

            If s.ShapeType = SdoShapeTypes.グループ Then

                For Each childKey As Integer In s.ChildShapeKeys

                    Dim shape As SdoShape = diagram.Shapes(childKey)

                    Select Case shape.ShapeType

                        Case SdoShapeTypes.テキスト

                            Dim ts2 As SdoTextShape = shape

                            If ts2.Tag Is Nothing = False AndAlso TypeOf ts2.Tag Is Model.Comment Then
                                ts2.FillColor = Model.GlobalModule.SpgDrawingConfig.PaperColor
                                ts2.FillDraw = True
                                ts2.Refresh()
                            End If


                    End Select
                Next

            End If
        Next

        Return diagram

    End Function

    Private Sub setSheetTitle(ByVal exSheet As ExSheet)

        ' Title001 always receives the title string; Title10001 is filled only in simple mode with
        ' Excel output.
        exSheet.SetValue(TitleCkey.Title001, Me.GetString("D0106F0000"))
        If RootConstants.IsSimpleMode AndAlso MyBase.ProcessingMode = ReportSheet.OutputMode.Excel Then
            exSheet.SetValue(TitleCkey.Title10001, GetString("D0059F0022"))
        End If

    End Sub
End Class
