' Holds the paper, grid and zoom side of the page. Paper size and PaperScale give the paper's
' world rectangle, and the paper face, hard margins, border, header and grid are all drawn by
' mapping that rectangle through the current device. ZoomIn, ZoomOut, ZoomAll and ZoomArea all end
' in SetZoom. SetZoom rescales the view's world width and height, then moves the view so a chosen
' pixel keeps showing the same world point. View position writes go through private write-only
' properties that clamp against PaperAnchor and PaperMarginPixel and update the back and front
' devices together. World Y grows upward, so the view top is the largest visible Y and points
' below it subtract from it.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms


Partial Public NotInheritable Class SdoPage

#Region "メンバ定数定義"

#End Region


#Region "メンバ変数定義"


#End Region


#Region "プロパティー 用紙関連"

    ''' <summary>紙面拡大率(1.0=1:1)</summary>
    Public Property PaperScale() As Double
        Get
            ' Scale is world units per millimetre of paper: PaperWorldSize multiplies the
            ' millimetre size by it, so 2.0 turns a 210 x 297 sheet into 420 x 594 world units.
            Return _paperScale
        End Get
        Set(ByVal Value As Double)

            '値が違っていれば実行
            If _paperScale <> Value Then
                '保持
                _paperScale = Value
                'シェイプ情報更新
                _shapes.RefreshAll()
                'ビュー表示補正
                If _backDevice IsNot Nothing Then
                    ' Scroll bar adjustment needs the back device and is skipped while it is
                    ' Nothing; the shape refresh above runs either way.
                    AdjustScrollBarPos()
                End If
            End If
        End Set
    End Property

    ''' <summary>用紙サイズ（mm単位）/用紙がSdoPaperKeys.Originalの時はカスタム用紙サイズを返す</summary>
    Public ReadOnly Property PaperSize() As Size
        Get
            ' The Original key ignores the orientation-dependent size and returns the stored
            ' custom size; any other key lets the paper object pick width and height for the
            ' current orientation.
            If _paper.Key = SdoPaperKeys.Original Then
                Return _paperOriginalSize
            End If
            Return _paper.GetSize(_paperOrientation)
        End Get
    End Property

    ''' <summary>カスタム用紙サイズ（mm単位）</summary>
    Public Property PaperOriginalSize() As Size
        Get
            Return _paperOriginalSize
        End Get
        Set(ByVal Value As Size)
            ' The value is stored as is, with no shape refresh or redraw; PaperOrientation also
            ' writes through here when it swaps the sides.
            _paperOriginalSize = Value
        End Set
    End Property

    ''' <summary>用紙のワールドサイズ</summary>
    Public ReadOnly Property PaperWorldSize() As SdoSize
        Get
            '作成
            Dim paperSizeInt As Size = Me.PaperSize
            ' Integer millimetres times PaperScale; no hard-margin offset is applied here, that is
            ' added by GetDrawPaperRectRegion.
            Return New SdoSize(paperSizeInt.Width * _paperScale, paperSizeInt.Height * _paperScale)
        End Get

    End Property

    ''' <summary>用紙のデバイスサイズ</summary>
    Public ReadOnly Property PaperDeviceSize(ByVal device As SdoDevice) As Size
        Get
            ' Measured through GetDrawPaperRectangle, so the result is the paper's pixel size at
            ' the given device's current view scale.
            Dim rect As Rectangle = GetDrawPaperRectangle(device)
            Return rect.Size
        End Get
    End Property


    ''' <summary>用紙の方向（縦・横）</summary>
    Public Property PaperOrientation() As SdoPaperOrientations
        Get
            Return _paperOrientation
        End Get
        Set(ByVal Value As SdoPaperOrientations)
            '値が違っていれば実行
            If _paperOrientation <> Value Then
                '保持
                _paperOrientation = Value
                ' Swaps the custom width and height, e.g. 100 x 200 becomes 200 x 100; this runs
                ' even when the current paper is not Original, so the stored custom size tracks
                ' each orientation change.
                Me.PaperOriginalSize = New Size(_paperOriginalSize.Height, _paperOriginalSize.Width)
            End If
        End Set
    End Property


    ''' <summary>用紙の表示の有無</summary>
    Public Property PaperVisible() As Boolean
        Get
            Return _paperVisible
        End Get
        Set(ByVal Value As Boolean)
            _paperVisible = Value
            ' Keeps the screen draw args in step, since UpdateDevice reads d.PaperDraw rather than
            ' this field; skipped while the args are not allocated.
            If _screenDrawArgs IsNot Nothing Then
                _screenDrawArgs.PaperDraw = Value
            End If
        End Set
    End Property

    ''' <summary>表示位置調節の指針</summary>
    Public Property PaperAnchor() As AnchorStyles
        Get
            ' Read by ScreenViewWorldLeft and ScreenViewWorldTop to decide which view edges are
            ' clamped against the paper.
            Return _paperAnchor
        End Get
        Set(ByVal Value As AnchorStyles)
            '値が違っていれば実行
            If _paperAnchor <> Value Then
                '保持
                _paperAnchor = Value
            End If
        End Set
    End Property

    ''' <summary>ヘッダー文字列</summary>
    Public Property PaperHeaderText() As String
        Get
            Return _paperHeaderText
        End Get
        Set(ByVal Value As String)
            _paperHeaderText = Value
        End Set
    End Property

    ''' <summary>表示用用紙の表示位置とウィンドウ内描画エリアのマージン幅（内面側のマージン）</summary>
    Public Property PaperMarginPixel() As Point
        Get
            ' X is the horizontal and Y the vertical pixel gap; ZoomAll passes it to ZoomArea as
            ' the inner margin, and the anchor clamps use it as the allowed scroll past the paper
            ' edge.
            Return _paperMarginPixel
        End Get
        Set(ByVal Value As Point)
            _paperMarginPixel = Value
        End Set
    End Property

    ''' <summary>表示用用紙の表示位置とウィンドウ内描画エリアのマージン幅を初期値(SdoConstants.PaperMarginPixel)にする</summary>
    Public Sub ResetPaperMargin()
        ' Changing the margin does not move the view; it is only read on the next zoom or position
        ' change.
        _paperMarginPixel = SdoConstants.PaperMarginPixel
    End Sub


    ''' <summary>用紙サイズを取得する</summary>
    Public Function GetPaperSize(ByVal paperSizes As PrinterSettings.PaperSizeCollection) As PaperSize
        '一致する用紙を見つける
        '1.まず KEY(Video_Paper) が一致するものを探す
        '2.1がない場合はサイズが一致するものを探す
        '3.なければ汎用用紙を生成

        '選択されている用紙のサイズ
        Dim paperWidthHeight As Size = Me.PaperSize
        '用紙のインチサイズ（正しいインチ単位ではなく1/100インチで表記するためにフレームワークで暗黙で定義されているためのおまじない）
        Dim foundPapersize As PaperSize = New PaperSize("カスタム用紙", CInt(ToInchFromMilli(paperWidthHeight.Width) * 100), CInt(ToInchFromMilli(paperWidthHeight.Height) * 100))
        'まず用紙種類(Video_Paper)が一致するものを探す
        Dim foundPapersizeTmp As PaperSize = Nothing
        ' Kind matching compares the printer paper's Kind value with the numeric paper key, and is
        ' skipped for A1 and Original, which go straight to the size search.
        If _paper.Key <> SdoPaperKeys.A1 AndAlso _paper.Key <> SdoPaperKeys.Original Then
            For Each paperSizeItem As PaperSize In paperSizes
                If CInt(paperSizeItem.Kind) = CInt(_paper.Key) Then
                    foundPapersizeTmp = paperSizeItem
                    Exit For
                End If
            Next
        End If
        ' Example for A4 (210 x 297 mm): 210 / 25.4 = 8.27 in, times 100 and CInt gives 827; 297
        ' gives 1169, so a printer entry of 827 x 1169 or 1169 x 827 is matched below.
        If foundPapersizeTmp Is Nothing Then
            '無ければサイズが一致するものを探す
            For Each paperSizeItem As PaperSize In paperSizes
                ' Sizes are compared in hundredths of an inch and accepted in either orientation;
                ' exact integer equality is required, so an entry off by one hundredth falls
                ' through to the custom size.
                If (paperSizeItem.Width = foundPapersize.Width AndAlso paperSizeItem.Height = foundPapersize.Height) OrElse (paperSizeItem.Width = foundPapersize.Height AndAlso paperSizeItem.Height = foundPapersize.Width) Then
                    foundPapersizeTmp = paperSizeItem
                    Exit For
                End If
            Next
        End If
        If foundPapersizeTmp Is Nothing Then
            'サイズも一致しない場合は作成した用紙
            foundPapersizeTmp = foundPapersize
        End If
        ' When nothing matches, the generated custom size built above is returned, so the result
        ' is never Nothing.
        Return foundPapersizeTmp
    End Function

    ''' <summary>プリンターの印刷不可範囲（マージン）値</summary>
    Public ReadOnly Property PrinterHardMargins() As SdoMargins
        Get
            ' Zero margins are returned when the page has no Root, so callers get a margins object
            ' either way.
            Dim marginRet As SdoMargins = New SdoMargins(0, 0, 0, 0)
            If Root IsNot Nothing Then
                marginRet = Root.PrinterHardMargins
            End If
            Return marginRet
        End Get
    End Property

    ''' <summary>プリンターの印刷不可範囲（マージン）値（ワールド座標単位に変換済み）</summary>
    Public ReadOnly Property PrinterHardMarginsWorldScale() As SdoMargins
        Get
            Dim marginRet As SdoMargins = Me.PrinterHardMargins
            ' Each side is multiplied by PaperScale, the same factor PaperWorldSize uses, so
            ' margins and paper share units; e.g. a margin of 5 at scale 2 becomes 10.
            marginRet.Left *= Me.PaperScale
            marginRet.Right *= Me.PaperScale
            marginRet.Top *= Me.PaperScale
            marginRet.Bottom *= Me.PaperScale
            Return marginRet
        End Get
    End Property

#End Region


#Region "プロパティー グリッド関連"

    ''' <summary>mm(1/1000Meter)単位をインチ(1 inch = 25.4 mm)に変換する</summary>
    Public Shared Function ToInchFromMilli(ByVal milliValue As Single) As Single
        ' Example: 297 mm / 25.4 = 11.69 inches, returned in single precision.
        Return CSng(milliValue / 25.4)
    End Function

    ''' <summary>グリッドの表示の有り無し</summary>
    Public Property GridVisible() As Boolean
        Get
            Return _gridVisible
        End Get
        Set(ByVal Value As Boolean)
            _gridVisible = Value
            ' Mirrored into the screen draw args, which UpdateDevice reads as d.GridDraw.
            If _screenDrawArgs IsNot Nothing Then
                _screenDrawArgs.GridDraw = Value
            End If
        End Set
    End Property

    ''' <summary>グリッドの横間隔</summary>
    Public Property GridHorizonInterval() As Double
        Get
            ' Spacing in world units between horizontal grid lines (a step in Y); DrawGrid draws
            ' no horizontal lines when it is zero or negative, which also keeps its stepping loops
            ' finite.
            Return _gridHorizonInterval
        End Get
        Set(ByVal Value As Double)
            _gridHorizonInterval = Value
        End Set
    End Property

    ''' <summary>グリッドの縦間隔</summary>
    Public Property GridVerticalInterval() As Double
        Get
            ' Spacing in world units between vertical grid lines (a step in X); zero or less turns
            ' vertical lines off in DrawGrid.
            Return _gridVerticalInterval
        End Get
        Set(ByVal Value As Double)
            _gridVerticalInterval = Value
        End Set
    End Property

    ''' <summary>グリッドの線の色</summary>
    Public Property GridLineColor() As Color
        Get
            Return _gridLineColor
        End Get
        Set(ByVal Value As Color)
            _gridLineColor = Value
        End Set
    End Property

    ''' <summary>グリッドの線のスタイル</summary>
    Public Property GridLineStyle() As DashStyle
        Get
            Return _gridLineStyle
        End Get
        Set(ByVal Value As DashStyle)
            _gridLineStyle = Value
        End Set
    End Property

    ''' <summary>グリッドの線の太さ（ワールド座標単位）</summary>
    Public Property GridLineWidth() As Double
        Get
            Return _gridLineWidth
        End Get
        Set(ByVal Value As Double)
            _gridLineWidth = Value
        End Set
    End Property

    ''' <summary>グリッドの開始座標の設定方式
    ''' <para>固定座標　X=0,Y=0　/　最初のシェイプの座標　/　一つ目のシェイプの座標　/　ページ中央座標　等..</para></summary>
    Public Property GridStartingPointType() As GridStartingPointTypes
        Get
            Return _gridStartingPointType
        End Get
        Set(ByVal Value As GridStartingPointTypes)
            _gridStartingPointType = Value
        End Set
    End Property

    ''' <summary>グリッドの開始座標</summary>
    Public ReadOnly Property GridStartingPoint() As SdoPoint
        Get
            Dim rectPoint As SdoPoint = New SdoPoint(0, 0)
            ' Only the StartingPointShape type moves the origin, to the shape collection's
            ' StartingPoint; every other type, or a missing shape collection, gives world 0,0.
            If Me.GridStartingPointType = GridStartingPointTypes.StartingPointShape AndAlso _shapes IsNot Nothing Then
                rectPoint = _shapes.StartingPoint
            End If
            '戻り値
            Return rectPoint
        End Get
    End Property

#End Region


#Region "プロパティー 一般"

    ''' <summary>ユーザー設定用</summary>
    Public Property Tag As Object
        Get
            Return _tag
        End Get
        Set(value As Object)
            _tag = value
        End Set
    End Property

    ''' <summary>
    ''' 描画環境色を更新し再描画します。
    ''' </summary>
    Public Sub RefreshEnvironmentColors()
        ' Draw args are rebuilt first so the redraw uses the new colours; without a back device
        ' only the args are rebuilt.
        AllocateDrawArgs()
        If _backDevice IsNot Nothing Then
            Draw()
        End If
    End Sub

    ''' <summary>シェイプ描画時の線幅太さを反映する場合にTrue（実際の描画線幅を本来の線幅に戻します）</summary>
    Public Property LineWidthDraw() As Boolean
        Get
            Return _lineWidthDraw
        End Get
        Set(ByVal value As Boolean)
            _lineWidthDraw = value
            ' Mirrored into the screen draw args so the next screen paint uses it.
            If _screenDrawArgs IsNot Nothing Then
                _screenDrawArgs.LineWidthDraw = value
            End If
        End Set
    End Property

    ''' <summary>シェイプ選択描画時の線幅太さを反映する場合にTrue（描画線幅を一定にします）</summary>
    Public Property LineWidthEdgeDraw() As Boolean
        Get
            Return _lineWidthEdgeDraw
        End Get
        Set(ByVal value As Boolean)
            _lineWidthEdgeDraw = value
            If _screenDrawArgs IsNot Nothing Then
                _screenDrawArgs.LineWidthEdgeDraw = value
            End If
        End Set
    End Property

    ''' <summary>デバイスへ反映のみ行う</summary>
    Private WriteOnly Property ScreenViewWorldLeft() As Double
        Set(ByVal Value As Double)

            '位置調節
            If (_paperAnchor And AnchorStyles.Right) <> 0 Then
                '右
                Dim maxXDevice As Integer = Me.PaperDeviceSize(_backDevice).Width + _paperMarginPixel.X - _backDevice.ViewDeviceWidth
                ' The right anchor caps how far the view scrolls right: the left edge in pixels
                ' may not pass paper width + margin - view width. Example: paper 1000 px, margin
                ' 20, view 800 px gives a cap of 220, so the paper's right edge stays 20 px inside
                ' the view.
                If _backDevice.GetDeviceWidth(Value) > maxXDevice Then
                    Value = _backDevice.GetWorldWidth(maxXDevice)
                End If
            End If
            If (_paperAnchor And AnchorStyles.Left) <> 0 Then
                '左
                Dim minXDevice As Integer = -_paperMarginPixel.X
                ' The left anchor keeps the view's left edge no further left than the margin
                ' before world 0; e.g. margin 20 allows -20 pixels but turns -50 into -20.
                If _backDevice.GetDeviceWidth(Value) < minXDevice Then
                    Value = _backDevice.GetWorldWidth(minXDevice)
                End If
            End If

            '値が違っていれば実行
            If Value <> _backDevice.ViewWorldLeft Then
                ' Only a real change is written, and both devices get the same value so the front
                ' layer stays aligned with the back image.
                _backDevice.ViewWorldLeft = Value
                _frontDevice.ViewWorldLeft = Value
            End If
        End Set
    End Property

    ''' <summary>デバイスへ反映のみ行う</summary>
    Private WriteOnly Property ScreenViewWorldTop() As Double
        Set(ByVal Value As Double)

            '位置調節
            If (_paperAnchor And AnchorStyles.Bottom) <> 0 Then
                '下
                Dim minYDevice As Integer = -_paperMarginPixel.Y + _backDevice.ViewDeviceHeight
                ' World Y grows upward, so the bottom anchor raises the top to at least view
                ' height - margin in pixels, leaving at most the margin below world 0. Example:
                ' view 600 px, margin 20: the top may not fall below 580 pixels.
                If _backDevice.GetDeviceHeight(Value) < minYDevice Then
                    Value = _backDevice.GetWorldHeight(minYDevice)
                End If
            End If
            If (_paperAnchor And AnchorStyles.Top) <> 0 Then
                '上
                Dim lockY As Integer = _paperMarginPixel.Y + Me.PaperDeviceSize(_backDevice).Height
                ' The top anchor caps the top at paper height + margin, so no more than the margin
                ' shows above the paper's top edge.
                If _backDevice.GetDeviceHeight(Value) > lockY Then
                    Value = _backDevice.GetWorldHeight(lockY)
                End If
            End If

            '値が違っていれば実行
            If Value <> _backDevice.ViewWorldTop Then
                ' Written to both devices, and only when it differs from the back device's value.
                _backDevice.ViewWorldTop = Value
                _frontDevice.ViewWorldTop = Value
            End If
        End Set
    End Property

    ''' <summary>デバイスへ反映のみ行う</summary>
    Private WriteOnly Property ScreenViewWorldWidth() As Double
        Set(ByVal Value As Double)
            ' Width and height are written without clamping or change checks; SetZoom and ZoomArea
            ' set them before the position, so the anchor clamps measure the paper at the new
            ' scale.
            _backDevice.ViewWorldWidth = Value
            _frontDevice.ViewWorldWidth = Value
        End Set
    End Property

    ''' <summary>デバイスへ反映のみ行う</summary>
    Private WriteOnly Property ScreenViewWorldHeight() As Double
        Set(ByVal Value As Double)
            _backDevice.ViewWorldHeight = Value
            _frontDevice.ViewWorldHeight = Value
        End Set
    End Property

    ''' <summary>ディスプレイに描画する際のワールド座標とデバイス座標の縮尺レート値を更新する</summary>
    Private Sub RefreshViewScale(ByVal zoomValue As Double)
        ' Does nothing while there is no owner container.
        If _ownerContainer Is Nothing Then Exit Sub

        '現在のビューのコントロール幅・高さ
        Dim viewDeviceWidth As Integer = _backDevice.ViewDeviceWidth
        Dim viewDeviceHeight As Integer = _backDevice.ViewDeviceHeight

        '拡大率で幅高さ設定
        If zoomValue = 100 Then
            '1:1
            ScreenViewWorldWidth = viewDeviceWidth
            ' At exactly 100 the device size is copied unchanged, so one world unit equals one
            ' pixel with no fractional span.
            ScreenViewWorldHeight = viewDeviceHeight
        Else
            ' World width is device width divided by the zoom factor. Example: an 800 x 600 view
            ' at zoom 200 spans 400 x 300 world units; at zoom 50, 1600 x 1200.
            ScreenViewWorldWidth = viewDeviceWidth / (zoomValue / 100.0)
            ' Height keeps the control's aspect ratio and reads the width just written to the back
            ' device, so it must follow the width assignment.
            ScreenViewWorldHeight = _backDevice.ViewWorldWidth * viewDeviceHeight / viewDeviceWidth
        End If
    End Sub


    ''' <summary>ディスプレイに描画する際のワールド座標とデバイス座標の相対位置を更新する</summary>
    Private Sub RefreshViewLocation(ByVal oldFocusWorldLocation As SdoPoint, ByVal focusDeviceLocation As Point)
        If _ownerContainer Is Nothing Then Exit Sub

        Dim focusPixel As Point
        ' With paper scale 1 and zoom 100 a world unit equals a pixel, so the position is computed
        ' from whole pixel values.
        If _paperScale = 1 AndAlso _zoom = 100 Then
            '全てが等倍（1:1）スケールの場合は整数座標で
            focusPixel = _backDevice.GetPixelPoint(oldFocusWorldLocation)
            ScreenViewWorldLeft = focusPixel.X - focusDeviceLocation.X
            ScreenViewWorldTop = focusPixel.Y + focusDeviceLocation.Y
        Else
            '通常処理
            Dim viewDeviceWidth As Integer = _backDevice.ViewDeviceWidth
            Dim viewDeviceHeight As Integer = _backDevice.ViewDeviceHeight
            Dim dViewWorldWidth As Double = _backDevice.ViewWorldWidth
            Dim dViewWorldHeight As Double = _backDevice.ViewWorldHeight
            ' Keeps the focused world point under the same pixel: left = focus X - pixel X * world
            ' units per pixel. Example: focus at world 500, pixel 200, 400 world units over 800
            ' pixels gives left = 500 - 100 = 400.
            ScreenViewWorldLeft = oldFocusWorldLocation.X - (focusDeviceLocation.X * dViewWorldWidth) / viewDeviceWidth
            ' Y is added because device Y grows downward while world Y grows upward, so the top
            ' lies above the focus point by its pixel row in world units.
            ScreenViewWorldTop = oldFocusWorldLocation.Y + (focusDeviceLocation.Y * dViewWorldHeight) / viewDeviceHeight
        End If
    End Sub

    ''' <summary>拡大率（100=100%）</summary>
    Public ReadOnly Property Zoom() As Double
        Get
            Return _zoom
        End Get
    End Property

    ''' <summary>
    ''' 現在の表示状態を拡大・縮小（ズーム）する。
    ''' </summary>
    ''' <param name="value">拡大率（100=100%）</param>
    Public Sub SetZoom(ByVal value As Double)
        ' Zooms about the view's centre pixel, found by mapping the back device's world centre to
        ' device coordinates.
        SetZoom(value, _backDevice.GetDevicePoint(_backDevice.ViewWorldCenter))
    End Sub

    ''' <summary>
    ''' 表示状態を拡大・縮小（ズーム）する。
    ''' </summary>
    ''' <param name="value">拡大率（100=100%）</param>
    ''' <param name="focusDeviceLocation">拡大・縮小の中心となる座標（現在の表示位置を基準とするデバイス座標）</param>
    Public Sub SetZoom(ByVal value As Double, _
                       ByVal focusDeviceLocation As Point)
        '表示倍率を限界値内に制御する
        value = ZoomLimitFilter(_zoom, value)
        ' If the clamped zoom equals the current one nothing happens: no redraw and no ZoomChanged
        ' event.
        If value <> _zoom Then
            Me.ClearFontCache()
            ' The world point under the focus pixel must be read before the scale changes; reading
            ' it afterwards would map the pixel through the new scale and the focused content
            ' would move.
            Dim focusWorldLocation As SdoPoint = _backDevice.GetWorldPoint(focusDeviceLocation)
            _zoom = value
            '縮尺変わった場合に変更後現在表示座標をずらすと修正
            Me.RefreshViewScale(_zoom)

            'フォーカス合わせ
            Me.RefreshViewLocation(focusWorldLocation, focusDeviceLocation)

            'ビュー表示補正
            Me.AdjustScrollBarPos()

            '再描画
            Me.Draw()
            ' ZoomChanged is raised after the view is moved and redrawn, so handlers see the final
            ' zoom and position.
            Me.OnZoomChanged(New EventArgs)
        End If
    End Sub

    ''' <summary>拡大率の制限値を返す</summary>
    Private Function ZoomLimitFilter(ByVal oldZoom As Double, ByVal newZoom As Double) As Double
        ' Clamped to the SdoConstants MinZoom..MaxZoom range before the snap to 100 below.
        If newZoom < SdoConstants.MinZoom Then
            newZoom = SdoConstants.MinZoom
        ElseIf newZoom > SdoConstants.MaxZoom Then
            newZoom = SdoConstants.MaxZoom
        End If
        'フロートの誤差修正
        If Math.Round(SdoPoint.GetRoundPointValue(newZoom), 0) = 100 Then
            ' A value that rounds to 100, such as one left a hair off after zooming in and back
            ' out, becomes exactly 100 so RefreshViewScale and RefreshViewLocation take their 1:1
            ' branches.
            newZoom = 100
        End If
        Return newZoom
    End Function


    ''' <summary>
    ''' 一覧表示する
    ''' </summary>
    Public Sub ZoomAll()
        ' The default shows the paper only.
        ZoomAll(True)
    End Sub

    ''' <summary>
    ''' 一覧表示する
    ''' </summary>
    ''' <param name="isPaperOnlyShow">用紙のみの表示ならTrue。シェイプの表示範囲を含む場合はFalse</param>
    Public Sub ZoomAll(ByVal isPaperOnlyShow As Boolean)
        Dim worldPaperSize As SdoSize = Me.PaperWorldSize
        ' A paper with zero world width or height would divide by zero when ZoomArea fits it, so
        ' nothing happens.
        If worldPaperSize.Width <> 0 AndAlso worldPaperSize.Height <> 0 Then
            Dim rectRegion As SdoRectRegion
            rectRegion = New SdoRectRegion(0, 0, worldPaperSize.Width, worldPaperSize.Height)
            '印刷不可範囲を用紙の原点方向にずらす
            If Me.Root.IsPrinterHardMarginOffset Then
                ' With the hard-margin offset on, the paper is drawn shifted left and down by the
                ' left and bottom margins (see GetDrawPaperRectRegion), so the fitted area moves
                ' with it.
                rectRegion.Offset(-Me.PrinterHardMarginsWorldScale.Left, -Me.PrinterHardMarginsWorldScale.Bottom)
            End If
            If isPaperOnlyShow = False AndAlso _shapes.Count <> 0 Then
                '用紙のみの表示を行わない場合かつ、シェイプが存在している
                Dim shapeRegion As SdoRectRegion = _shapes.GetAllRangeRect
                ' Grows the rectangle to the union of paper and all shapes, one edge at a time, so
                ' shapes lying off the paper are included.
                If rectRegion.X1 > shapeRegion.X1 Then
                    rectRegion.X1 = shapeRegion.X1
                End If
                If rectRegion.Y1 > shapeRegion.Y1 Then
                    rectRegion.Y1 = shapeRegion.Y1
                End If
                If rectRegion.X2 < shapeRegion.X2 Then
                    rectRegion.X2 = shapeRegion.X2
                End If
                If rectRegion.Y2 < shapeRegion.Y2 Then
                    rectRegion.Y2 = shapeRegion.Y2
                End If
            End If
            ' The page's pixel margin leaves a gap around the fitted area.
            Me.ZoomArea(rectRegion, _paperMarginPixel)
        End If
    End Sub

    ''' <summary>指定範囲までズームし、指定範囲を表示する</summary>
    Public Sub ZoomArea(ByVal viewRect As SdoRectRegion)
        ' The public form fits with no pixel margin.
        ZoomArea(viewRect, New System.Drawing.Point(0, 0))
    End Sub

    ''' <summary>指定範囲までズームし、指定範囲を表示する</summary>
    Private Sub ZoomArea(ByVal viewRect As SdoRectRegion, ByVal pixelMargin As Point)
        ' Optimize runs before the corners are read for the size and centre below.
        viewRect.Optimize()
        Dim deviceRectWidth As Integer = _backDevice.ViewDeviceWidth
        Dim deviceRectHeight As Integer = _backDevice.ViewDeviceHeight

        '用紙サイズ
        Dim paperSizeValue As Size = Me.PaperSize

        '指定ズーム範囲のワールド座標サイズ
        Dim viewSize As New SdoSize(viewRect.X2 - viewRect.X1, viewRect.Y2 - viewRect.Y1)

        '枠内マージンドットを指定かつ用紙と同じ枠がある場合そのサイズを使う
        If (deviceRectHeight - pixelMargin.Y * 2) / (deviceRectWidth - pixelMargin.X * 2) >= viewSize.Height / viewSize.Width Then
            '現在の表示枠を横幅基準で指定横幅とした場合の拡大率
            Dim zoomRate As Double = (deviceRectWidth - pixelMargin.X * 2) / viewSize.Width
            ' Compares aspect ratios: if the usable view is relatively taller than the area, width
            ' limits the fit. Example: 800 x 600 view, no margin, area 400 x 100: 0.75 >= 0.25, so
            ' zoomRate = 800 / 400 = 2 and the view spans 400 x 300 world units.
            ScreenViewWorldWidth = deviceRectWidth / zoomRate
            ScreenViewWorldHeight = _backDevice.ViewWorldWidth * deviceRectHeight / deviceRectWidth
        Else
            '現在の表示枠を縦高さ基準で指定縦高さとした場合の拡大率
            Dim zoomRate As Double = (deviceRectHeight - pixelMargin.Y * 2) / viewSize.Height
            ' Otherwise height limits: area 100 x 400 in the same view gives zoomRate 600 / 400 =
            ' 1.5 and a span of 533.3 x 400.
            ScreenViewWorldHeight = deviceRectHeight / zoomRate
            ScreenViewWorldWidth = _backDevice.ViewWorldHeight * deviceRectWidth / deviceRectHeight
        End If

        'viewRect中央がコントロールの枠中央になる位置を求める
        Dim worldLeft As Double = -((_backDevice.ViewWorldWidth - viewSize.Width) / 2) + viewRect.X1
        Dim worldTop As Double = -((_backDevice.ViewWorldHeight - viewSize.Height) / 2) + viewRect.Y1

        ' The spare span is split evenly on both sides. Continuing the 400 x 100 example, left =
        ' X1 and worldTop = Y1 - 100, the view's bottom edge.
        ScreenViewWorldLeft = worldLeft
        ' worldTop is the bottom of the view, so the view height is added to get the top: Y1 - 100
        ' + 300 = Y1 + 200, which is 150 above the area's centre.
        ScreenViewWorldTop = _backDevice.ViewWorldHeight + worldTop

        '外部メソッドで通常速度で処理されるため
        '拡大率を更新しておき、フォーカスメソッドにて更新速度を速める
        _zoom = 0
        ' _zoom is zeroed so SetZoom treats the computed value as a change; it then reapplies it
        ' (800 * 100 / 400 = 200 in the example) about the view centre, clamping it, adjusting
        ' scroll bars, redrawing and raising ZoomChanged.
        Me.SetZoom(deviceRectWidth * 100 / _backDevice.ViewWorldWidth)
    End Sub


    ''' <summary>
    ''' 表示状態を拡大する。
    ''' </summary>
    ''' <param name="rate">拡大率。省略や0が指定されたときは既定値を適用する。</param>
    Public Sub ZoomIn(Optional rate As Double = 0)
        ZoomIn(_backDevice.ViewDeviceCenter, rate)
    End Sub

    ''' <summary>
    ''' 現在の表示状態を拡大する。
    ''' </summary>
    ''' <param name="focusLocationDevice">拡大の中心とする座標。</param>
    ''' <param name="rate">拡大率。省略や0が指定されたときは既定値を適用する。</param>
    Public Sub ZoomIn(ByVal focusLocationDevice As Point,
                      Optional rate As Double = 0)
        ' A rate of 0 falls back to the root's MouseWheelZoomRate; e.g. zoom 100 with rate 1.25
        ' becomes 125, which SetZoom then clamps.
        If rate = 0 Then rate = _root.MouseWheelZoomRate
        SetZoom(_zoom * rate, focusLocationDevice)
    End Sub


    ''' <summary>
    ''' 表示状態を縮小する。
    ''' </summary>
    ''' <param name="rate">縮小率。省略や0が指定されたときは既定値を適用する。</param>
    Public Sub ZoomOut(Optional rate As Double = 0)
        ZoomOut(_backDevice.ViewDeviceCenter, rate)
    End Sub

    ''' <summary>
    ''' 現在の表示状態を縮小する。
    ''' </summary>
    ''' <param name="focusLocationDevice">縮小の中心座標。</param>
    ''' <param name="rate">縮小率。省略や0が指定されたときは既定値を適用する。</param>
    Public Sub ZoomOut(ByVal focusLocationDevice As Point,
                       Optional rate As Double = 0)
        If rate = 0 Then rate = _root.MouseWheelZoomRate
        ' Dividing by the same rate reverses a ZoomIn, e.g. 125 / 1.25 = 100.
        SetZoom(_zoom / rate, focusLocationDevice)
    End Sub

    ''' <summary>指定ページの表示中心と倍率を取り込む
    ''' <para>転送元と転送先の用紙のワールド座標が同じで無い場合は用紙の中心を同期する</para></summary>
    Public Function ImportViewLocation(ByVal sourcePage As SdoPage) As Boolean
        Dim ret As Boolean = False
        ' Returns False and leaves the view alone when the source is missing or disposed.
        If sourcePage IsNot Nothing AndAlso sourcePage._isDisposed = False Then
            '倍率
            _zoom = sourcePage._zoom
            '表示位置
            Dim offset As SdoPoint = sourcePage.GetPageOffset(Me)

            ' Zoom is copied directly, without ZoomLimitFilter, a redraw or ZoomChanged. The
            ' source view is shifted by the offset GetPageOffset returns for this page; left and
            ' top go through the anchor clamps, width and height do not.
            Me.ScreenViewWorldLeft = sourcePage.ScreenDevice.ViewWorldLeft + offset.X
            Me.ScreenViewWorldTop = sourcePage.ScreenDevice.ViewWorldTop + offset.Y
            Me.ScreenViewWorldWidth = sourcePage.ScreenDevice.ViewWorldWidth
            Me.ScreenViewWorldHeight = sourcePage.ScreenDevice.ViewWorldHeight

            ret = True
        End If
        Return ret
    End Function

    ''' <summary>
    ''' オブジェクトのプロパティーをインポートする。
    ''' </summary>
    ''' <param name="sourceItem">インポート元のページ</param>
    Public Sub Import(sourceItem As SdoPage)
        ' Permission flags are read through the source's public properties and the remaining
        ' settings straight from its fields; nothing is rescaled or redrawn here.
        _allowShapeCopy = sourceItem.AllowShapeCopy
        _allowShapeControlCopy = sourceItem.AllowShapeControlCopy
        _allowShapePaste = sourceItem.AllowShapePaste
        _allowShapeDelete = sourceItem.AllowShapeDelete
        _allowShapeMove = sourceItem.AllowShapeMove

        _lineWidthDraw = sourceItem._lineWidthDraw
        _lineWidthEdgeDraw = sourceItem._lineWidthEdgeDraw

        ' Paper and grid settings are assigned to fields directly, so the PaperOrientation swap
        ' and the draw-args mirroring in the setters do not run.
        _paper = sourceItem._paper
        _paperScale = sourceItem._paperScale
        _paperOrientation = sourceItem._paperOrientation
        _paperMarginPixel = sourceItem._paperMarginPixel
        _paperOriginalSize = sourceItem._paperOriginalSize
        _paperVisible = sourceItem._paperVisible
        _paperHeaderText = sourceItem._paperHeaderText
        _paperAnchor = sourceItem._paperAnchor
        _gridVisible = sourceItem._gridVisible
        _gridHorizonInterval = sourceItem._gridHorizonInterval
        _gridVerticalInterval = sourceItem._gridVerticalInterval
        _gridLineColor = sourceItem._gridLineColor
        _gridLineStyle = sourceItem._gridLineStyle
        _gridLineWidth = sourceItem._gridLineWidth
        _gridStartingPointType = sourceItem._gridStartingPointType

        _layers.Import(sourceItem._layers)
        _activeLayerKey = sourceItem._activeLayerKey
        ' The find-layer key list is emptied and refilled, replacing rather than merging the keys.
        _activeRegionFindLayerKeys.Clear()
        _activeRegionFindLayerKeys.AddRange(sourceItem._activeRegionFindLayerKeys)

        ' Shapes are imported last, after layers and the active layer key are in place.
        _shapes.Import(sourceItem._shapes)
    End Sub


#End Region


#Region "フォーカス操作"

    ''' <summary>指定位置が表示中の画面内にあるように表示を移動する</summary>
    Public Function EnsureVisible(ByVal rectRegion As SdoRectRegion, ByVal pixelMargin As Integer) As Boolean
        ' Redraws by default.
        Return EnsureVisible(rectRegion, pixelMargin, True)
    End Function

    ''' <summary>指定位置が表示中の画面内にあるように表示を移動する</summary>
    Public Function EnsureVisible(ByVal rectRegion As SdoRectRegion, ByVal pixelMargin As Integer, ByVal isDraw As Boolean) As Boolean
        Dim ret As Boolean = False
        Dim newRect As SdoRectRegion = New SdoRectRegion(rectRegion)
        ' The pixel margin is turned into world units with the horizontal scale and applied to all
        ' four sides.
        Dim worldMargin As Double = _backDevice.GetWorldWidth(pixelMargin)
        newRect.X1 -= worldMargin
        newRect.Y1 -= worldMargin
        newRect.X2 += worldMargin
        newRect.Y2 += worldMargin

        Dim left As Double = _backDevice.ViewWorldLeft
        ' Scrolls right just enough to show the right edge, then left if needed to show the left
        ' edge, which wins when the area is wider than the view. Example: view 400 wide at left 0,
        ' area X 450..500 with no margin: left becomes 100.
        If left < newRect.X2 - _backDevice.ViewWorldWidth Then
            left = newRect.X2 - _backDevice.ViewWorldWidth
        End If
        If left > newRect.X1 Then
            left = newRect.X1
        End If

        Dim top As Double = _backDevice.ViewWorldTop
        ' Same in Y with world Y upward: the top is lowered to at most Y1 + view height so the
        ' bottom edge shows, then raised to at least Y2 so the top edge shows, which wins if the
        ' area is taller than the view.
        If top > newRect.Y1 + _backDevice.ViewWorldHeight Then
            top = newRect.Y1 + _backDevice.ViewWorldHeight
        End If
        If top < newRect.Y2 Then
            top = newRect.Y2
        End If
        If _backDevice.ViewWorldLeft <> left OrElse _backDevice.ViewWorldTop <> top Then
            ' Both devices are written directly, bypassing the anchor clamps in
            ' ScreenViewWorldLeft and ScreenViewWorldTop.
            _backDevice.ViewWorldLeft = left
            _backDevice.ViewWorldTop = top
            _frontDevice.ViewWorldLeft = left
            _frontDevice.ViewWorldTop = top
            Me.AdjustScrollBarPos()
            ' Returns True only when the view moved and was redrawn; a move with isDraw False
            ' returns False.
            If isDraw = True Then
                Me.Draw()
                ret = True
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' 指定範囲の中心座標が表示される倍率とスクロールレートを設定する
    ''' </summary>
    Public Function CenterVisible(ByVal rectRegion As SdoRectRegion) As Boolean
        Return CenterVisible(rectRegion, True)
    End Function

    ''' <summary>
    ''' 指定範囲の中心座標が表示される倍率とスクロールレートを設定する
    ''' </summary>
    Public Function CenterVisible(ByVal rectRegion As SdoRectRegion, ByVal isDraw As Boolean) As Boolean
        Dim ret As Boolean = False
        Dim centerPoint As SdoPoint = rectRegion.Center
        ' Left is half a view width left of the centre and top half a view height above it, since
        ' world Y grows upward; the zoom is left unchanged.
        Dim x As Double = centerPoint.X - _backDevice.ViewWorldWidth / 2
        Dim y As Double = centerPoint.Y + _backDevice.ViewWorldHeight / 2
        ' Same write and return rules as EnsureVisible.
        If _backDevice.ViewWorldLeft <> x OrElse _backDevice.ViewWorldTop <> y Then
            _backDevice.ViewWorldLeft = x
            _backDevice.ViewWorldTop = y
            _frontDevice.ViewWorldLeft = x
            _frontDevice.ViewWorldTop = y
            Me.AdjustScrollBarPos()
            If isDraw = True Then
                Me.Draw()
                ret = True
            End If
        End If
        Return ret
    End Function

#End Region


#Region "描画処理"

    ''' <summary>
    ''' Set True by UpdateScreenDevice after painting and cleared by Draw on the back device.
    ''' </summary>
    Public ReadOnly Property IsDeviceUpdated() As Boolean
        Get
            Return _isDeviceUpdated
        End Get
    End Property

    ''' <summary>
    ''' 本ページの内容を描画を反映する。
    ''' </summary>
    Public Sub Draw()
        ' Does nothing until the screen draw args exist.
        If _screenDrawArgs IsNot Nothing Then
            Draw(_screenDrawArgs)
        End If

    End Sub


    ''' <summary>
    ''' 本ページの内容を描画を反映する。
    ''' </summary>
    ''' <param name="d">描画パラメータ。</param>
    Public Sub Draw(ByVal d As SdoShapeDrawArgs)
        ' Printing, or a page without a picture box, paints at once; otherwise painting is left to
        ' the window surface refresh.
        If d.PrintMode = True OrElse _windowPictureBox Is Nothing Then
            '印刷時 または ウィンドウ自体がない時は即実行
            Me.UpdateDevice(d)
        Else
            ' Only a draw aimed at the back device is deferred; a non-print draw for any other
            ' device with a window present does nothing. Clearing both flags makes the next
            ' UpdateScreenDevice repaint.
            If d.Device Is _backDevice Then
                _isDeviceUpdated = False
                _root.IsSharedUpdateDeviceSurface = False
                '通常デバイス時は最後に1度だけ実行（第一デバイス更新で_IsDeviceUpdatedがTrueになっている、２デバイス目で描画し終わったらFalseにするのが本処理）
                Me.RefreshWindowSurface()
            End If
        End If
    End Sub

    ''' <summary>
    ''' スクリーンデバイスを更新する。
    ''' </summary>
    Public Sub UpdateScreenDevice()

        'ウィンドウサイズを反映
        AllocateDevice(_windowPictureBox.ClientSize)

        ' Repaints if either this page's flag or the root's shared flag is clear, then sets both,
        ' so repeated calls with no Draw between them skip painting.
        If _isDeviceUpdated = False OrElse _root.IsSharedUpdateDeviceSurface = False Then
            UpdateDevice(_screenDrawArgs)
            Me._isDeviceUpdated = True
            _root.IsSharedUpdateDeviceSurface = True
        End If
    End Sub

    Private Sub UpdateDevice(ByVal d As SdoShapeDrawArgs)

        '背景クリア
        If d.PrintMode = False Then
            ' Only screen output is cleared to the environment background; printed output is not
            ' cleared.
            d.Device.Clear(EnvironmentColors.Background)
        End If

        ' Layers are painted back to front: paper face, back view shapes, background shapes, grid,
        ' middle view shapes, out-of-page link points (flag True), shapes, link points again (flag
        ' False), function points, hard margins, border and header, selection frames, then front
        ' view shapes.
        If d.PaperDraw = True Then
            '用紙背景の描画
            DrawPaperFace(d)
        End If

        If _viewBackShapes.Count <> 0 Then
            _viewBackShapes.Draw(d)
        End If

        '背景となるべきシェイプを描画
        _shapes.DrawBackground(d)

        If d.GridDraw = True Then
            '目盛り
            DrawGrid(d)
        End If

        '中間層の描画
        If _viewMidShapes.Count <> 0 Then
            _viewMidShapes.Draw(d)
        End If

        'シェイプを描画
        If d.FunctionPointsDraw = True AndAlso _connectPointLinkPages IsNot Nothing Then
            DrawOutPageLinkConnectPoint(_connectPointLinkPages, d, True)
        End If

        _shapes.Draw(d)

        If d.FunctionPointsDraw = True AndAlso _connectPointLinkPages IsNot Nothing Then
            DrawOutPageLinkConnectPoint(_connectPointLinkPages, d, False)
        End If

        If d.FunctionPointsDraw = True Then
            '中継点その他を個別描画
            _shapes.DrawFunctionPoints(d)
        End If

        If d.PaperDraw = True Then
            'プリンタ印刷不可範囲を描画
            DrawPrinterHardMargins(d)

            '用紙境界線描画
            DrawPaperBorder(d)

            'ヘッダー文字列
            If _paperHeaderText IsNot Nothing AndAlso _paperHeaderText.Length <> 0 Then
                DrawPaperHeaderText(d)
            End If
        End If


        'シェイプの選択枠描画
        If _selection.Count <> 0 Then
            ' Selection frames are drawn with their own argument object instead of d.
            _selection.Draw(_shapeSelectionDrawArgs)
        End If

        '前面層の描画
        If _viewFrontShapes.Count <> 0 Then
            _viewFrontShapes.Draw(d)
        End If

        ' Screen output on roots that support GDI screen drawing ends with the back device's GDI
        ' bitmap being drawn.
        If d.PrintMode = False AndAlso _root.IsGdiScreemDrawingSupported = True Then
            '画面表示の場合は直接代入 
            _backDevice.DrawScreenGdiBitmap()
        End If
    End Sub








    Private Sub DrawPaperFace(ByVal d As SdoShapeDrawArgs)
        ' Monochrome output converts the environment colour to grey; the brush is disposed after
        ' the fill.
        Dim brushBack As SolidBrush = New SolidBrush(If(d.Monochrome = True, SdoTools.ConvGrayScaleColor(EnvironmentColors.Paper), EnvironmentColors.Paper))
        Dim rectInt As Rectangle = Me.GetDrawPaperRectangle(d.Device)
        d.Device.Graph.FillRectangle(brushBack, rectInt)
        brushBack.Dispose()
    End Sub


    ''' <summary>プリンター機角マージンを描画する</summary>
    Private Sub DrawPrinterHardMargins(ByVal d As SdoShapeDrawArgs)
        ' Nothing is drawn when the scaled margins are empty.
        If Me.PrinterHardMarginsWorldScale.IsEmpty = False Then
            '描画色の決定
            Dim hardMargineColor As Color = If(d.Monochrome = True, SdoTools.ConvGrayScaleColor(EnvironmentColors.PaperHardMargin), EnvironmentColors.PaperHardMargin)
            ' Alpha 128 makes the strips half transparent so content beneath stays visible.
            hardMargineColor = Color.FromArgb(128, hardMargineColor)
            Dim brushBack As SolidBrush = New SolidBrush(hardMargineColor)
            Dim rectInt As Rectangle = Me.GetDrawPaperRectangle(d.Device)
            '描画
            Dim g As Graphics = d.Device.Graph
            Dim m As SdoMargins = Me.PrinterHardMarginsWorldScale
            ' World margins become pixels through the absolute ViewWorldPerDeviceX/Y factor, with
            ' Abs discarding any sign, and are rounded up so a partial pixel still shows. Example:
            ' 2.3 world units at 1.5 gives 3.45, drawn as 4 px.
            Dim mLX As Integer = CInt(Math.Ceiling(m.Left * Math.Abs(d.Device.ViewWorldPerDeviceX)))
            Dim mRX As Integer = CInt(Math.Ceiling(m.Right * Math.Abs(d.Device.ViewWorldPerDeviceX)))
            Dim mTY As Integer = CInt(Math.Ceiling(m.Top * Math.Abs(d.Device.ViewWorldPerDeviceY)))
            ' Top and bottom strips take the full paper width; left and right strips fill only the
            ' height between them, so corners are not blended twice at half alpha.
            Dim mBY As Integer = CInt(Math.Ceiling(m.Bottom * Math.Abs(d.Device.ViewWorldPerDeviceY)))

            'Top
            g.FillRectangle(brushBack, rectInt.X, rectInt.Y, rectInt.Width, mTY)
            'Bottom
            g.FillRectangle(brushBack, rectInt.X, rectInt.Y + rectInt.Height - mBY, rectInt.Width, mBY)
            'Left
            g.FillRectangle(brushBack, rectInt.X, rectInt.Y + mTY, mLX, rectInt.Height - (mTY + mBY))
            'Right
            g.FillRectangle(brushBack, rectInt.X + rectInt.Width - mRX, rectInt.Y + mTY, mRX, rectInt.Height - (mTY + mBY))

            brushBack.Dispose()
        End If
    End Sub


    Private Sub DrawPaperBorder(ByVal d As SdoShapeDrawArgs)
        ' A width of 0 draws a one-pixel line at any scale; width and height are reduced by 1 so
        ' the right and bottom lines fall inside the paper rectangle rather than one pixel past
        ' it.
        Dim borderPen As Pen = New Pen(If(d.Monochrome = True, SdoTools.ConvGrayScaleColor(EnvironmentColors.PaperBorder), EnvironmentColors.PaperBorder), 0.0F)
        Dim rectInt As Rectangle = Me.GetDrawPaperRectangle(d.Device)
        d.Device.Graph.DrawRectangle(borderPen, rectInt.X, rectInt.Y, rectInt.Width - 1, rectInt.Height - 1)
        borderPen.Dispose()
    End Sub


    ''' <summary>
    ''' Maps the world paper rectangle, including any hard-margin offset, to this device's pixels.
    ''' </summary>
    Public Function GetDrawPaperRectangle(ByVal g As SdoDevice) As Rectangle
        Dim rectPaper As SdoRectRegion = Me.GetDrawPaperRectRegion
        Return g.GetDeviceRectangle(rectPaper)
    End Function

    ''' <summary>ワールド座標系における用紙の描画位置＋サイズを返す</summary>
    Public Function GetDrawPaperRectRegion() As SdoRectRegion
        Dim worldPaperSize As SdoSize = Me.PaperWorldSize
        Dim rectWorld As SdoRectRegion
        ' With offset on, the paper shifts left by the left margin and down by the bottom margin.
        ' Example: margins left 5, bottom 8, paper 210 x 297 gives -5,-8 to 205,289.
        If Me.Root.IsPrinterHardMarginOffset = True Then
            'プリンター印刷不可範囲を反映した座標
            Dim worldRectPoint1 As SdoPoint = New SdoPoint(-Me.PrinterHardMarginsWorldScale.Left, -Me.PrinterHardMarginsWorldScale.Bottom)
            Dim worldRectPoint2 As SdoPoint = New SdoPoint(worldPaperSize.Width - Me.PrinterHardMarginsWorldScale.Left, worldPaperSize.Height - Me.PrinterHardMarginsWorldScale.Bottom)
            rectWorld = New SdoRectRegion(worldRectPoint1, worldRectPoint2)
        Else
            'そのまま
            rectWorld = New SdoRectRegion(0, 0, worldPaperSize.Width, worldPaperSize.Height)
        End If
        Return rectWorld
    End Function

    Private Sub DrawPaperHeaderText(ByVal d As SdoShapeDrawArgs)
        Dim device As SdoDevice = d.Device
        '描画色の決定
        Dim headerBrush As SolidBrush = New SolidBrush(If(d.Monochrome = True, SdoTools.ConvGrayScaleColor(EnvironmentColors.PaperHeader), EnvironmentColors.PaperHeader))
        '描画デバイス用座標
        Dim headerPoint As Point
        ' The anchor is the paper's top-left corner in device pixels, using the same offset as
        ' GetDrawPaperRectRegion.
        If Me.Root.IsPrinterHardMarginOffset = False Then
            '非オフセットの場合
            headerPoint = device.GetDevicePoint(0, Me.PaperWorldSize.Height)
        Else
            'オフセットの場合
            headerPoint = device.GetDevicePoint(-Me.PrinterHardMarginsWorldScale.Left, Me.PaperWorldSize.Height - Me.PrinterHardMarginsWorldScale.Bottom)
        End If
        ' Text height is measured with the root's header font on the device's Graphics and
        ' truncated to whole pixels.
        Dim fontHeight As Integer = CInt(device.Graph.MeasureString(_paperHeaderText, _root.PaperHeaderFont).Height)
        ' Moves the anchor up by that height less one pixel, so the text sits just above the
        ' paper's top edge.
        headerPoint.Y -= fontHeight - 1
        '描画(ペインデバイスが座標がPixelPointなのでデバイスはWorld系なので逆変換)
        device.DrawString(_paperHeaderText, _root.PaperHeaderFont, headerBrush, device.GetWorldPoint(headerPoint))
        headerBrush.Dispose()
    End Sub


    ''' <summary>
    ''' 目盛りを描画する
    ''' </summary>
    Private Sub DrawGrid(ByVal d As SdoShapeDrawArgs)

        Dim device As SdoDevice = d.Device

        ' The grid pen is a fixed one pixel wide, whatever the zoom.
        Dim lineWidth As Single = 1

        '線色の決定
        Dim lineColor As Color = If(d.Monochrome = True, SdoTools.ConvGrayScaleColor(Me._gridLineColor), Me._gridLineColor)

        'アンチエイリアスモード
        Dim antiAliasMode As SmoothingMode = device.Graph.SmoothingMode
        ' Antialiasing is turned off so one-pixel lines stay crisp; the previous mode is restored
        ' at the end.
        device.Graph.SmoothingMode = SmoothingMode.None

        '描画ペン
        Dim gridPen As Pen = New Pen(lineColor, lineWidth)
        gridPen.DashStyle = Me._gridLineStyle

        '用紙サイズ
        Dim startingPoint As SdoPoint = Me.GridStartingPoint
        Dim paperWorld As SdoSize = Me.PaperWorldSize

        '用紙の上端用紙の構内最左座標
        Dim beginPointY As System.Drawing.Point
        ' beginPointY becomes the paper's top-left pixel and beginPointX its bottom-right, each
        ' clamped to the view, together forming the box lines are drawn in.
        If Me.Root.IsPrinterHardMarginOffset = False Then
            'ノーマル
            beginPointY = device.GetDevicePoint(0, paperWorld.Height)
        Else
            '非印刷領域オフセット
            beginPointY = device.GetDevicePoint(0, paperWorld.Height - _
                                                       (Me.PrinterHardMarginsWorldScale.Top + Me.PrinterHardMarginsWorldScale.Bottom))
        End If
        ' Clamped so lines never start left of or above the visible area.
        If beginPointY.X < 0 Then
            beginPointY.X = 0
        End If
        If beginPointY.Y < 0 Then
            beginPointY.Y = 0
        Else
            '両端表示されない時があるため1ピクセルインクリメント
            beginPointY.Y += 1
        End If

        '用紙の右端ヨコ座標
        Dim beginPointX As System.Drawing.Point
        If Me.Root.IsPrinterHardMarginOffset = False Then
            'ノーマル
            beginPointX = device.GetDevicePoint(paperWorld.Width, 0)
        Else
            'オフセットした用紙サイズを使用する
            beginPointX = device.GetDevicePoint(paperWorld.Width - (Me.PrinterHardMarginsWorldScale.Left + Me.PrinterHardMarginsWorldScale.Right), 0)
        End If
        ' Right and bottom limits are clamped to the view size; when visible, the right edge steps
        ' in one pixel to the border's rightmost column.
        If beginPointX.X > device.ViewDeviceWidth Then
            beginPointX.X = device.ViewDeviceWidth
        Else
            beginPointX.X -= 1
        End If
        If beginPointX.Y > device.ViewDeviceHeight Then
            beginPointX.Y = device.ViewDeviceHeight
        End If

        'ヨコ目盛り
        If _gridHorizonInterval > 0 AndAlso beginPointY.X <= beginPointX.X Then

            ' Horizontal lines need a positive spacing and a non-empty horizontal span. They step
            ' from the grid start both ways: upward from seq 0 until reaching the paper height,
            ' skipping Y at or below 0, then downward from seq -1 until Y goes below 0. Example:
            ' start 25, spacing 10, height 60 draws 25, 35, 45, 55, then 15 and 5.
            Dim seq As Integer

            'Top以下の位置
            seq = 0
            Do
                Dim yy2 As Double = startingPoint.Y + seq * _gridHorizonInterval
                If yy2 > 0 Then
                    If yy2 >= paperWorld.Height Then Exit Do

                    Dim pointY As Point = device.GetDevicePoint(0, yy2)
                    ' Only rows inside the clamped paper box are drawn; rows off screen still
                    ' advance the loop.
                    If beginPointY.Y <= pointY.Y AndAlso pointY.Y <= beginPointX.Y Then
                        device.Graph.DrawLine(gridPen, beginPointY.X, pointY.Y, beginPointX.X, pointY.Y)
                    End If
                End If
                seq += 1
            Loop


            '下方向の座標を表示した座標内MINに来るまでループしYY2計算  
            seq = -1
            Do
                Dim yy3 As Double = startingPoint.Y + seq * _gridHorizonInterval
                If yy3 < paperWorld.Height Then
                    ' The downward pass ends at negative Y and skips values at or above the paper
                    ' height, such as a start above the paper.
                    If yy3 < 0 Then Exit Do

                    Dim pointY As Point = device.GetDevicePoint(0, yy3)
                    If beginPointY.Y <= pointY.Y AndAlso pointY.Y <= beginPointX.Y Then
                        device.Graph.DrawLine(gridPen, beginPointY.X, pointY.Y, beginPointX.X, pointY.Y)
                    End If
                End If
                seq -= 1
            Loop
        End If

        'タテ目盛り
        If _gridVerticalInterval > 0 AndAlso beginPointY.Y <= beginPointX.Y Then

            ' Vertical lines use the same two-pass stepping in X; the rightward pass skips X of 0
            ' or less and the leftward pass stops there, so X of 0 or less is never drawn.
            Dim seq As Integer

            'Left横座標ループ
            '表示左横座標内MAXに来るまでループしXX2計算
            seq = 0
            Do
                Dim xx2 As Double = startingPoint.X + seq * _gridVerticalInterval
                If xx2 > 0 Then
                    If xx2 >= paperWorld.Width Then Exit Do

                    ' Columns outside the clamped paper box are skipped.
                    Dim pointX As Point = device.GetDevicePoint(xx2, 0)
                    If beginPointY.X <= pointX.X AndAlso pointX.X <= beginPointX.X Then
                        device.Graph.DrawLine(gridPen, pointX.X, beginPointY.Y, pointX.X, beginPointX.Y)
                    End If
                End If
                seq += 1
            Loop

            'Right横座標
            '表示右横座標内MINに来るまでループしXX2計算
            seq = -1
            Do
                Dim xx3 As Double = startingPoint.X + seq * _gridVerticalInterval
                If xx3 < paperWorld.Width Then
                    If xx3 <= 0 Then Exit Do

                    Dim pointX As Point = device.GetDevicePoint(xx3, 0)
                    If beginPointY.X <= pointX.X AndAlso pointX.X <= beginPointX.X Then
                        device.Graph.DrawLine(gridPen, pointX.X, beginPointY.Y, pointX.X, beginPointX.Y)
                    End If
                End If
                seq -= 1
            Loop
        End If
        ' The pen is disposed and the caller's smoothing mode restored, so later drawing on the
        ' same Graphics is unaffected.
        gridPen.Dispose()
        device.Graph.SmoothingMode = antiAliasMode
    End Sub

#End Region


End Class
