' Builds one report sheet for a tubing system, with a drawing of the system for each floor and the
' system name, floor name and elevation beside each image. GetPageCnt sets the page count from the
' floor count. UpdateSheet copies the template block once for each extra floor, initializes the
' sheet and hands off to updateFloors. updateFloors walks the floors in order, renders each one
' through GetImage and GetPage, and advances the shared OffsetRow between pages. GetPage changes
' document display flags and layer visibility for the drawing and puts all of them back before it
' returns.
Option Explicit On

Imports Belnedex.DrawingObjects
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model


Public Class ReportSheetOf_11
    Inherits ReportSheet

    ''' <summary>
    ''' This flag and isShowMcaMocpValue are passed unchanged to AutoWiring.DrawReportWiring in
    ''' GetPage.
    ''' </summary>
    Private isShowElectricalIsolatorsValue As Boolean
    Private isShowMcaMocpValue As Boolean

    ''' <summary>
    ''' Rows in one printed page, header included; the per-floor step of 37 used in UpdateSheet and
    ''' updateFloors equals 42 minus the 5 header rows.
    ''' </summary>
    Private Const _PageRowCnt As Integer = 42

    Private Const _HeadRowCnt As Integer = 5


    ''' <summary>
    ''' Keys passed to exSheet.SetValue and SetImage to address cells of the sheet template.
    ''' </summary>
    Private Enum Ckey
        ' ヘッダータイトル
        Title = 1000
        System = 1001
        ImageStart = 1002
        ImageEnd = 1003
        Floor = 1101
        Elevation = 1102
        ' デフォルトヘッダー
        Title10001 = 10001
    End Enum

    Public Property IsShowElectricalIsolators() As Boolean
        Get
            Return isShowElectricalIsolatorsValue
        End Get
        Set(ByVal Value As Boolean)
            isShowElectricalIsolatorsValue = Value
        End Set
    End Property

    Public Property IsShowMcaMocp() As Boolean
        Get
            Return isShowMcaMocpValue
        End Get
        Set(ByVal Value As Boolean)
            isShowMcaMocpValue = Value
        End Set
    End Property

    Public Sub New(ByVal document As Model.Document, ByVal ts As Model.TubingSystem, ByVal pageNumber As PageNumber)
        MyBase.New(document, pageNumber)

        Me._tsList.Add(ts)
        Me._isDraw = True

        ' 印刷用紙設定
        Me.Orientation = OrientationMode.Landscape

        '-----------------------------------------------------------------------------------------------------
        ' シート名設定
        Me.BaseSheetName = Me.GetSheetName(11)
        ' ヘッダータイトル
        Dim title As String = Me.GetString("D0053F0032")
        ' The default title is replaced only when the system text is exactly "Ventilators" or
        ' "ERV".
        Select Case Me.TubingSystem.Text
            Case "Ventilators"
                title = Me.GetString("D0112F0000")
            Case "ERV"
                title = Me.GetString("D0112F0001")
        End Select
        ' タイトル
        Me.GetTitleName(11, title)
        ' 新規シート追加位置設定
        Me.InsertAfterSheetName = Me.GetSheetName(14)

        ' All three names come from the trimmed display text, so two systems with the same display
        ' text get the same sheet name.
        Me.IndexName = Me.TubingSystem.DisplayText.Trim
        Me.SubIndexName = Me.TubingSystem.DisplayText.Trim + " " + Me.GetString("D0053F0013").Trim
        Me._sheetName = Me.TubingSystem.DisplayText.Trim + "_" + Me.GetString("D0053F0013").Trim

    End Sub

    Public Overrides Function UpdateSheet(ByVal exSheet As ExSheet) As Boolean
        MyBase.Mode = Modes.Output

        ' Returns False and writes nothing when the system has no output; GetPageCnt makes the
        ' same check and reports 0 pages.
        If Me.checkTS(Me.TubingSystem, True) = False Then
            Return False
        End If

        ' For floorCnt = 3 the loop runs twice: it copies 37 rows at row 42, then at row 79, and
        ' leaves pageRowCnt at 116.
        Dim addRowCnt As Integer = 37
        Dim pageRowCnt As Integer = _PageRowCnt

        ' ページ列数の取得
        ' PageCnt = 階層数

        Dim floorCnt As Integer = MyBase.GetFloorCnt(Nothing)
        exSheet.SetValue(Ckey.Title, 0, 0, Me.TitleName)
        ' Indirect表示用にシートタイトルをセット
        If SystemDrawing.Model.RootConstants.IsSimpleMode AndAlso MyBase.ProcessingMode = ReportSheet.OutputMode.Excel Then
            exSheet.SetValue(Ckey.Title10001, GetString("D0059F0022"))
        End If
        If floorCnt > 1 Then
            ' ページが2つ以上の場合デフォルトテンプレのコピー
            For pageLoop As Integer = 1 To (floorCnt - 1)
                Me.CopyRow(exSheet, _HeadRowCnt, addRowCnt, pageRowCnt)

                pageRowCnt = pageRowCnt + addRowCnt
            Next
        End If

        ' ページ設定
        ' 指定行毎に指定Page数を追加していく。
        MyBase.InitializeSheet(exSheet, Me._PageRowCnt, _HeadRowCnt)

        ' Cleared before updateFloors adds this system's floor list under its key, so a repeated
        ' call starts from an empty collection.
        Me._floorList.Clear()

        Me.updateFloors(exSheet)

        Return True

    End Function

    Public Overrides Function GetPageCnt(ByVal exSheet As ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer

        ' 出力内容がない場合
        If Me.checkTS(Me.TubingSystem, True) = False Then
            Me.PrePageCnt = -1 'シートの表示判定を行う為変更
            Return 0
        End If
        ' ページ数 = システム出力内容の階層数（階層がない場合は空白とする為、１）
        Dim floorCnt As Integer = Me.GetFloorCnt(Nothing)

        ' No floors still gives one page, e.g. floorCnt 0 sets PrePageCnt to 1.
        Me.PrePageCnt = Math.Max(floorCnt, 1)


        Return Me.PrePageCnt

    End Function


    Private Sub updateFloors(ByVal exSheet As ExSheet)
        ' フロア情報の取得
        Dim floorList As List(Of Model.Floor) = Me.GetFloors(Nothing)

        ' フロア情報の格納
        Me._floorList.Add(Me.TubingSystem.Key, floorList)

        ' endKey is -1 when the last entry is Nothing, and then no page breaks are added;
        ' otherwise the last floor's key marks the one floor with no page after it.
        Dim endKey As Integer = If(floorList.Last Is Nothing = True, -1, floorList.Last.Key)

        For Each targetFloor As Model.Floor In floorList

            ' In PDF mode no cell values or images are written, but the out-of-spec mark and the
            ' page advance still run for every floor.
            If MyBase.ProcessingMode <> OutputMode.PDF Then
                exSheet.SetValue(Ckey.System, MyBase.OffsetRow, 0, Me.TubingSystem.DisplayText)

                If targetFloor Is Nothing = False Then
                    exSheet.SetValue(Ckey.Floor, MyBase.OffsetRow, 0, Me.GetFloorString(targetFloor))
                    exSheet.SetValue(Ckey.Elevation, MyBase.OffsetRow, 0, Me.GetElevationString(targetFloor))
                End If

                Dim image As System.Drawing.Bitmap = Me.GetImage(targetFloor)

                MyBase.SetImage(exSheet, Ckey.ImageStart, Ckey.ImageEnd, MyBase.OffsetRow, image, False)

                ' Each floor's bitmap is disposed before the next floor is rendered.
                image.Dispose()
            End If

            ' マスタ編集の不具合対応
            Me.setOutOfSpec(exSheet)

            ' A page is added after every floor except the last. OffsetRow grows by what
            ' AddNewPage returns plus 37, so the next floor's cells land one page further down.
            If endKey <> -1 AndAlso targetFloor.Key <> endKey Then
                MyBase.OffsetRow += MyBase.AddNewPage(exSheet, exSheet.PageRows + MyBase.OffsetRow)
                MyBase.OffsetRow += 37
            End If

        Next

    End Sub

    Private Sub setOutOfSpec(ByVal exSheet As ExSheet)
        ' Marks the sheet only in Output mode when the system's error check reports a report
        ' error, at the header height plus the current OffsetRow.
        If MyBase.Mode = Modes.Output AndAlso Me.TubingSystem.ErrorCheckClass.IsReportError Then
            Me.SetOutOfSpecImage(exSheet, _HeadRowCnt + MyBase.OffsetRow, 4, 610, -1)
        End If
    End Sub

    ''' <summary>
    ''' Renders the floor's page to a bitmap bounded by the rectangle of its shapes, then disposes
    ''' the page because only the bitmap is kept.
    ''' </summary>
    Private Function GetImage(ByVal floor As Model.Floor) As System.Drawing.Bitmap

        Dim page As SdoPage = Me.GetPage(floor)

        Dim image As Bitmap = MyBase.GetPageImage(page, GetShapesRect(page.Shapes, Nothing))

        page.Dispose()
        page = Nothing

        Return image

    End Function

    Public Overrides Function GetPage(ByVal ts As Model.TubingSystem, ByVal floor As Model.Floor) As Belnedex.DrawingObjects.SdoPage

        ' 新しいPageの作成
        Dim basePage As SdoPage = New SdoPage(ts.SdoPage.Root)
        Dim page As SdoPage = ts.SdoPage

        ' rated capacity, required capacity, corrected capacity, Capabillitiesは表示しない
        Dim showRC As Boolean = ts.OwnerCollection.Document.Properties.ShowRatedCapacity
        Dim showRQC As Boolean = ts.OwnerCollection.Document.Properties.ShowRquiredCapacity
        Dim showCC As Boolean = ts.OwnerCollection.Document.Properties.ShowCorrectedCapacity
        Dim showC As Boolean = ts.OwnerCollection.Document.Properties.ShowCapabillities

        ' Validところもすべて非表示にする
        Dim visibleDic As New Dictionary(Of Integer, Boolean)
        ' Records each layer's visibility before hiding it, so the Finally block can restore every
        ' layer by key.
        For Each layer As SdoLayer In page.Layers
            visibleDic.Add(layer.Key, layer.Visible)
            layer.Visible = False
        Next

        Try

            ' The capacity flags are switched off before RefreshInformationLayer, so the refreshed
            ' information is built without them.
            ts.OwnerCollection.Document.Properties.ShowRatedCapacity = False
            ts.OwnerCollection.Document.Properties.ShowRquiredCapacity = False
            ts.OwnerCollection.Document.Properties.ShowCorrectedCapacity = False
            ts.OwnerCollection.Document.Properties.ShowCapabillities = False
            ts.Drawing.RefreshInformationLayer(True, False)   'PagePositionLayer,ISO Information,CommentLayer,DesignConditionLayer,AirVolumeLayer,WiringLayer可視化

            ' AutoCAD SHX Text
            Me.SetLayerVisible(page, 520, True, floor)
            ' Piping Symbol
            Me.SetLayerVisible(page, 521, True, floor)

            ' With no floor the whole system is drawn: layers 10 and 108 are shown directly, and
            ' the wiring is drawn with -1 instead of a floor key.
            If floor Is Nothing Then
                ' 係数表示・ISO Linked DataをTubing Drawing Layerにセットする
                page.Layers(10).Visible = True
                page.Layers(108).Visible = True

                Model.AutoWiring.DrawReportWiring(ts, True, True, -1, Me.IsShowElectricalIsolators, Me.IsShowMcaMocp)
            Else
                ' 係数表示・ISO Linked DataをTubing Drawing Layerにセットする
                For Each layer As SdoLayer In page.Layers
                    ' Matches layers whose key divided by 1000 is the floor key. For example, on
                    ' floor 3, layer 3010 (3010 \ 1000 = 3, Mod 1000 = 10) is made visible, and so
                    ' is 3108.
                    If layer.Key > 1000 AndAlso layer.Key \ 1000 = floor.Key Then
                        Dim k As Integer = layer.Key Mod 1000
                        If k = 10 Then
                            layer.Visible = True
                        End If
                        If k = 108 Then
                            layer.Visible = True
                        End If
                    End If
                Next

                Model.AutoWiring.DrawReportWiring(ts, True, True, floor.Key, Me.IsShowElectricalIsolators, Me.IsShowMcaMocp)
            End If

            ' Systemの作成
            basePage.Import(page)
        Finally
            ' Runs even if drawing or Import throws, so the power supply offsets, layers 520 and
            ' 521, the four capacity flags and every saved layer visibility are put back in every
            ' case.
            Model.AutoWiring.ResetPowerSupplyShapeOffset(ts)

            ' Layer Visible 解除
            ' AutoCAD SHX Text
            Me.SetLayerVisible(page, 520, False, floor)
            ' Piping Symbol
            Me.SetLayerVisible(page, 521, False, floor)

            ts.OwnerCollection.Document.Properties.ShowRatedCapacity = showRC
            ts.OwnerCollection.Document.Properties.ShowRquiredCapacity = showRQC
            ts.OwnerCollection.Document.Properties.ShowCorrectedCapacity = showCC
            ts.OwnerCollection.Document.Properties.ShowCapabillities = showC

            ' Validところも再表示する
            For Each keyPair As KeyValuePair(Of Integer, Boolean) In visibleDic
                page.Layers(keyPair.Key).Visible = keyPair.Value
            Next

            ' Refreshed after the flags are restored, so the information layer again follows the
            ' document's own settings.
            ts.Drawing.RefreshInformationLayer(False, False)
        End Try

        Return basePage

    End Function
End Class
