' Wraps one drawing-object root and configures it for tubing diagrams: scrolling, wheel zoom,
' automatic line-tip connection, a narrow set of snap rules and environment colors. The wrapper
' keeps the Root, which supplies the active document, its tubing systems and the image manager,
' and tracks the active tubing system together with its page. Pages are created against the same
' root, and their layer and background setup is handed to shared TubingSystem methods. Image
' shapes are resized from each image's aspect ratio and the model type in their Tag, and geometry
' helpers find points on polylines, tube label points and the next similar shape in sorted order.
Option Explicit On

Imports System.Windows.Forms
Imports Belnedex.DrawingObjects
Imports System.Drawing

''' <summary>
''' ExBookPro用System.Drawingを操作するためのラッパーメソッドの基本処理を集約したクラス
''' </summary>
Public Class SdoWrapperBase

#Region "変数"
    ''' <summary>
    ''' ExBookPro用のSDO
    ''' </summary>
    ''' <remarks>
    ''' このSDOを操作オブジェクト
    ''' </remarks>
    Protected _sdo As SdoRoot

    ''' <summary>
    ''' Normally kept in step with _activeSystem by the ActiveSystem setter, but SetActivePage and
    ''' ActivePage replace it alone, so it can point at a page other than the active system's.
    ''' </summary>
    Protected WithEvents _sdoActivePage As SdoPage

    ''' <summary>
    ''' When this or its page is Nothing, the InputMode setter stores the mode but skips all
    ''' redrawing. SearchNextPositionShape dereferences it without a check, so it must be set before
    ''' that call.
    ''' </summary>
    Protected _activeSystem As VALVIRIO.SystemDrawing.Model.TubingSystem

    ''' <summary>
    ''' イベント：入力モード切替
    ''' </summary>
    ''' <param name="newMode">＜引数＞</param>
    Public Event InputModeChanged(ByVal newMode As VALVIRIO.SystemDrawing.Model.GlobalModule.InputModeTypes)

    Public Event ActivePageChanged(sender As Object, e As EventArgs)

    ''' <summary>
    ''' SDO描画の利用環境
    ''' </summary>
    Protected _root As Root

    ''' <summary>
    ''' 入力モード
    ''' </summary>
    Protected _inputMode As VALVIRIO.SystemDrawing.Model.GlobalModule.InputModeTypes = VALVIRIO.SystemDrawing.Model.GlobalModule.InputModeTypes.instUnit

#End Region
#Region "処理"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks>
    ''' Sdo　：　ExBook用Sdoを初期化します。
    ''' </remarks>
    Public Sub New(ByVal root As Root)
        ' Every page made by AddSdoPage is bound to this one root, so the settings applied here
        ' hold for all of them.
        _sdo = New Belnedex.DrawingObjects.SdoRoot
        _sdo.AutoScroll = True

        _sdo.MouseWheelZoomRate = 1.3

        '自動接続
        _sdo.IsAutoLineTipConnection = True

        'オブジェクト接続可能のスナップフラグを設定します。
        RefresAllowSnaps(_sdo)
        ' Assigned after the root is configured; InputMode, RefreshDrawArea and the image refresh
        ' methods read _root, so it must not be Nothing when they run.
        _root = root

        '背景色を設定します。
        Me.RefreshEnvironmentColors()

    End Sub

    ''' <summary>
    ''' 図面背景色設定
    ''' </summary>
    Public Sub RefreshEnvironmentColors()
        ' The colors are read into a local, changed there and then written back through the
        ' property as a whole.
        Dim ec As SdoEnvironmentColors = _sdo.EnvironmentColors
        ec.Background = VALVIRIO.SystemDrawing.Model.GlobalModule.SpgDrawingConfig.MarginColor
        ' An empty color is given for the paper border, while margin and paper colors come from
        ' the shared drawing configuration.
        ec.PaperBorder = Color.Empty
        ec.Paper = VALVIRIO.SystemDrawing.Model.GlobalModule.SpgDrawingConfig.PaperColor
        _sdo.EnvironmentColors = ec
    End Sub
    ''' <summary>
    ''' アロウオブジェクト接続可能のスナップフラグ
    ''' </summary>
    ''' <param name="sdo">＜引数＞</param>
    ''' <remarks>
    ''' 　スナップを設定します。
    ''' </remarks>
    Public Sub RefresAllowSnaps(ByVal sdo As SdoRoot)
        ' Every snap kind is turned off except connection points, pole points and right-angle
        ' connection, so lines only snap to those.
        sdo.AllowSnaps.IntersectionPoint = False
        sdo.AllowSnaps.CornerPoint = False
        sdo.AllowSnaps.MiddlePoint = False
        sdo.AllowSnaps.CenterPoint = False
        sdo.AllowSnaps.OnLinePoint = False
        '接続点 有効
        sdo.AllowSnaps.ConnectionPoint = True
        sdo.AllowSnaps.GridIntersectionPoint = False
        sdo.AllowSnaps.GridOnLinePoint = False

        'ポール位置 有効
        sdo.AllowSnaps.PolePoint = True

        ' 水平と垂直
        sdo.AllowSnaps.RightAngleAwayConnectionPoint = True

    End Sub

#End Region
#Region "プロパティー"
    ''' <summary>
    ''' 入力モード
    ''' </summary>
    ''' <value>入力モードを設定します。</value>
    ''' <returns>入力モードの値を返します。</returns>
    ''' <remarks>
    ''' 全系統の表示レイヤーと入力モードを切り替えます。
    ''' </remarks>
    Public Property InputMode() As VALVIRIO.SystemDrawing.Model.GlobalModule.InputModeTypes
        Get
            Return _inputMode
        End Get
        Set(ByVal Value As VALVIRIO.SystemDrawing.Model.GlobalModule.InputModeTypes)
            Dim oldInputMode As VALVIRIO.SystemDrawing.Model.GlobalModule.InputModeTypes = _inputMode
            ' The field is updated before the early return, so a mode set while no system is
            ' active is still kept and returned by the getter, but no layers change and
            ' InputModeChanged is not raised.
            _inputMode = Value

            If _activeSystem Is Nothing OrElse _activeSystem.SdoPage Is Nothing Then
                Return
            End If

            ' Every tubing system of the active document switches its visible layer and mode, not
            ' only the active one, so all systems stay in the same mode.
            For Each ts As VALVIRIO.SystemDrawing.Model.TubingSystem In _root.ActiveDocument.TubingSystems
                ts.ChangeVisibleLayer(_inputMode)
                ts.InputMode = _inputMode
            Next
            ' Only the active system's page is redrawn here.
            _activeSystem.SdoPage.Draw()

            ' Unit function points are refreshed with instUnit whatever the new mode is.
            _activeSystem.Drawing.RefreshUnitFunctionPoints(VALVIRIO.SystemDrawing.Model.GlobalModule.InputModeTypes.instUnit)
            ' Raised last, so handlers see layers that have already been switched and redrawn.
            RaiseEvent InputModeChanged(_inputMode)

        End Set
    End Property
    Public Property ActiveSystem() As VALVIRIO.SystemDrawing.Model.TubingSystem
        Get
            Return _activeSystem
        End Get
        Set(ByVal value As VALVIRIO.SystemDrawing.Model.TubingSystem)

            ' Setting the system also moves the active page to that system's page, or clears it
            ' when the system is Nothing.
            _activeSystem = value

            If _activeSystem Is Nothing Then
                _sdoActivePage = Nothing
            Else
                _sdoActivePage = _activeSystem.SdoPage
            End If
        End Set

    End Property
    ''' <summary>
    ''' ExBook用Sdoを返します。
    ''' </summary>
    ''' <returns>Sdoの値を返します。</returns>
    ''' <remarks>
    ''' _Sdo　：　ExBook用Sdo
    ''' </remarks>
    Public ReadOnly Property Sdo() As SdoRoot
        Get
            Return _sdo
        End Get
    End Property

    ''' <summary>
    ''' ExBook用Sdo小ページを設定します。
    ''' </summary>
    ''' <remarks>
    ''' newPage　：　小ページ
    ''' </remarks>
    Public Overridable Sub SetActivePage(ByVal newPage As SdoPage)
        ' Only the page changes; _activeSystem is left as it was.
        _sdoActivePage = newPage
    End Sub

    ''' <summary>
    ''' 現在表示中SDO小ページを返します
    ''' </summary>
    ''' <value>小ページを設定します。</value>
    ''' <returns>小ページを返します。</returns>
    ''' <remarks>
    ''' _SdoActivePage　：　小ページ
    ''' </remarks>
    Public Property ActivePage() As SdoPage
        Get
            Return _sdoActivePage
        End Get
        Set(ByVal value As SdoPage)
            _sdoActivePage = value
        End Set
    End Property

    ''' <summary>
    ''' Sdo画面小ページ
    ''' </summary>
    ''' <returns>新しい空のリストを返します。</returns>
    Public ReadOnly Property Pages() As List(Of SdoPage)
        Get
            ' A new empty list is built on each read, so items added to the result are not kept
            ' anywhere.
            Return New List(Of SdoPage)
        End Get
    End Property

    ''' <summary>
    ''' クラスの新しいSdoPageオブジェクトを生成
    ''' </summary>
    ''' <param name="ts">＜引数＞</param>
    ''' <param name="container">＜引数＞</param>
    ''' <param name="initializeCancel">＜引数＞</param>
    ''' <returns>＜返り値＞</returns>
    Public Overridable Function AddSdoPage(ByVal ts As VALVIRIO.SystemDrawing.Model.TubingSystem, ByVal container As System.Windows.Forms.Control _
    , Optional ByVal initializeCancel As Boolean = False) As SdoPage
        ' The page is created on the shared root, and its Tag holds the tubing system so the
        ' owning system can be found from the page.
        Dim newSdoPage As New SdoPage(_sdo)

        newSdoPage.Tag = ts
        '小ページにコンテナを設定
        newSdoPage.OwnerContainer = container '例外が発生するため追加
        '小ページの初期化
        If Not initializeCancel Then
            ' The shared TubingSystem.InitializeSdoPage is called here, not this class's
            ' InitializeSdoPage; passing initializeCancel = True skips it and returns a bare page.
            VALVIRIO.SystemDrawing.Model.TubingSystem.InitializeSdoPage(newSdoPage, True)
        End If
        Return newSdoPage
    End Function

    ''' <summary>
    ''' Sdo小ページの初期化
    ''' </summary>
    ''' <param name="sdoPage">＜引数＞</param>
    Public Sub InitializeSdoPage(ByVal sdoPage As SdoPage)
        '設定済みの小ページにたいする処理
        sdoPage.PaperKey = SdoPaperKeys.Original       '小ページ用紙（ユーザー設定）
        ' A scale of 1 is 100%.
        sdoPage.PaperScale = 1      ' 小ページ縮尺（100%）
        ' Anchored on all four sides, so the page follows its container's size.
        sdoPage.PaperAnchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
        ' Layers are created before the background is drawn.
        VALVIRIO.SystemDrawing.Model.TubingSystem.InitializeLayers(sdoPage)
        '小ページの背景を作成
        InitializeSdoPageBackGround(sdoPage)
        sdoPage.AllowShapeControlCopy = False
        'Zoom
        sdoPage.SetZoom(100, New Point(0, 0))
    End Sub
    ''' <summary>
    ''' Sdoカンバスの背景の再初期化
    ''' </summary>
    ''' <param name="page">＜引数＞</param>
    ''' <remarks>
    ''' page省略時は全系統の小ページを対象とします。
    ''' </remarks>
    Public Sub RefreshDrawArea(Optional ByVal page As SdoPage = Nothing)
        '再初期化
        If page Is Nothing Then
            ' With no page given, the background of each tubing system's page in the active
            ' document is rebuilt.
            For Each tubsys As VALVIRIO.SystemDrawing.Model.TubingSystem In _root.ActiveDocument.TubingSystems
                InitializeSdoPageBackGround(tubsys.SdoPage)
            Next
        Else
            InitializeSdoPageBackGround(page)
        End If
    End Sub
    ''' <summary>
    ''' SDO小ページの背景を作成する
    ''' </summary>
    ''' <param name="page">SDOページオブジェクト</param>
    ''' <remarks>
    ''' 実際の処理はTubingSystemのSubに任せる
    ''' </remarks>
    Protected Overridable Sub InitializeSdoPageBackGround(ByVal page As SdoPage)
        ' Overridable, so a derived class can replace how the background is drawn while
        ' RefreshDrawArea and InitializeSdoPage still call it.
        VALVIRIO.SystemDrawing.Model.TubingSystem.InitializeSdoPageBackGround(page)
    End Sub
    ''' <summary>
    ''' Sdo画面イメージ図形オブジェクトイメージ再表示
    ''' </summary>
    ''' <param name="shape">＜引数＞</param>
    ''' <param name="imageKey">＜引数＞</param>
    Public Sub RefreshImageShapeImage(ByVal shape As SdoImageShape, ByVal imageKey As String, Optional ByVal zoom As Integer = 0)
        ' For top-view keys, the image manager's back and line colors are first copied from the
        ' document properties, so the fetched image uses the current colors.
        If imageKey.EndsWith("@TopView") Then
            'topViewLine
            _root.ImageManager.TopViewBackColor = _root.ActiveDocument.Properties.TopViewBackColor
            _root.ImageManager.TopViewLineColor = _root.ActiveDocument.Properties.TopViewLineColor
        End If
        RefreshImageShapeImage(_root.ImageManager, shape, imageKey, zoom)
    End Sub

    ''' <summary>
    ''' Sizes the shape from the image and the Tag type before setting the image. Example: landscape
    ''' outdoor unit, zoom 2, key "A" &amp; vbTab &amp; "B" &amp; vbTab &amp; "C@TopView" gives
    ''' width 80+20 = 100, plus (3-1)*2*10 = 40, so 140; a 200x100 image then gives height 140*0.5 =
    ''' 70. A Nothing image leaves the shape untouched.
    ''' </summary>
    Public Shared Sub RefreshImageShapeImage(ByVal imageManeger As VALVIRIO.SystemDrawing.Model.ImageManager, ByVal shape As SdoImageShape, ByVal imageKey As String, Optional ByVal zoom As Integer = 0)
        Dim img As Image = imageManeger.GetImage(imageKey)

        If Not img Is Nothing Then
            ' Landscape images fix the width and derive the height; square and portrait images fix
            ' the height and derive the width.
            If img.Width > img.Height Then
                ' Tags of other types, or no Tag, keep the current size but still get the new
                ' image.
                If Not shape.Tag Is Nothing Then
                    If TypeOf shape.Tag Is Model.OutdoorUnit Then
                        shape.Width = 80 + 10 * zoom
                        '横向きで表示する場合、縦向きの長さを加算する
                        If imageKey.EndsWith("@TopView") Then
                            Dim keyParts As String() = imageKey.Split(CChar(vbTab))

                            shape.Width += ((keyParts.Length - 1) * 2 * 10)
                        End If
                        ' "/" on two integers gives a Double in VB, so the aspect ratio is kept
                        ' without integer truncation.
                        shape.Height = shape.Width * (img.Height / img.Width)
                    ElseIf TypeOf shape.Tag Is Model.IndoorUnit Then
                        ' A large PAC fixes the height at 70 even for a landscape image, unlike
                        ' other indoor units, which fix the width at 60.
                        If CType(shape.Tag, Model.IndoorUnit).IsLargePAC Then
                            shape.Height = 70 + 10 * zoom
                            shape.Width = shape.Height * (img.Width / img.Height)
                        Else
                            shape.Width = 60 + 10 * zoom
                            shape.Height = shape.Width * (img.Height / img.Width)
                        End If
                    ElseIf TypeOf shape.Tag Is Model.Ventilator OrElse TypeOf shape.Tag Is Model.ERVKit Then
                        shape.Width = 60 + 10 * zoom
                        shape.Height = shape.Width * (img.Height / img.Width)
                    End If
                End If
            Else
                If Not shape.Tag Is Nothing Then
                    If TypeOf shape.Tag Is Model.OutdoorUnit Then
                        shape.Height = 80 + 10 * zoom
                        shape.Width = shape.Height * (img.Width / img.Height)
                    ElseIf TypeOf shape.Tag Is Model.IndoorUnit Then
                        Dim indoor As Model.IndoorUnit = TryCast(shape.Tag, Model.IndoorUnit)
                        ' FlexAirStand is tested before LargePAC, so a unit that is both gets the
                        ' 80 height.
                        If indoor.IsFlexAirStand Then
                            shape.Height = 80 + 10 * zoom
                            shape.Width = shape.Height * (img.Width / img.Height)
                        ElseIf indoor.IsLargePAC Then
                            shape.Height = 70 + 10 * zoom
                            shape.Width = shape.Height * (img.Width / img.Height)
                        Else
                            shape.Height = 60 + 10 * zoom
                            shape.Width = shape.Height * (img.Width / img.Height)
                        End If
                    ElseIf TypeOf shape.Tag Is Model.Ventilator OrElse TypeOf shape.Tag Is Model.ERVKit Then
                        shape.Height = 60 + 10 * zoom
                        shape.Width = shape.Height * (img.Width / img.Height)
                    End If
                End If
            End If
            ' The image is set only after sizing, and Refresh is called so the shape is redrawn at
            ' its new size.
            shape.Image = img
            shape.Refresh()
        End If

    End Sub
    ''' <summary>
    ''' SDO画面イメージ図形オブジェクトイメージ再表示（室外機）
    ''' </summary>
    ''' <param name="shape">＜引数＞</param>
    ''' <param name="imageKey">＜引数＞</param>
    Public Sub RefreshImageShapeImageOutdoorUnit(ByVal shape As SdoImageShape, ByVal imageKey As String, Optional ByVal zoom As Integer = 0)
        ' Same as the outdoor-unit branch of RefreshImageShapeImage, but without any Tag check.
        ' Example: portrait 100x200 image, zoom 1 gives height 90 and width 90*0.5 = 45.
        If imageKey.EndsWith("@TopView") Then
            'topViewLine
            _root.ImageManager.TopViewBackColor = _root.ActiveDocument.Properties.TopViewBackColor
            _root.ImageManager.TopViewLineColor = _root.ActiveDocument.Properties.TopViewLineColor
        End If
        Dim img As Image = _root.ImageManager.GetImage(imageKey)

        If Not img Is Nothing Then
            If img.Width > img.Height Then

                ' With zoom 0 a landscape outdoor unit starts 80 wide, and each zoom step adds 10.
                shape.Width = 80 + 10 * zoom

                '横向きで表示する場合、縦向きの長さを加算する
                If imageKey.EndsWith("@TopView") Then
                    Dim keyParts As String() = imageKey.Split(CChar(vbTab))

                    ' Each tab-separated part after the first adds 20 to the width.
                    shape.Width += ((keyParts.Length - 1) * 2 * 10)
                End If

                shape.Height = shape.Width * (img.Height / img.Width)

            Else
                shape.Height = 80 + 10 * zoom
                shape.Width = shape.Height * (img.Width / img.Height)
            End If
            shape.Image = img
            shape.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' ポリライン上のポイント位置
    ''' </summary>
    ''' <param name="p">＜引数＞</param>
    ''' <param name="polyline">＜引数＞</param>
    ''' <param name="pointOnVertex">＜引数＞</param>
    ''' <returns>＜返り値＞</returns>
    Protected Function PointOnSdoPolyline(ByRef p As SdoPoint, ByRef polyline As SdoShape, Optional ByRef pointOnVertex As Boolean = False) As Integer
        'ポイント位置番号
        PointOnSdoPolyline = -1
        ' Returns the index of the matching vertex, or of the start vertex of the segment the
        ' point lies on, or -1. The last vertex is tested first because the loop never tests it as
        ' a vertex. pointOnVertex is only ever set to True, so a caller must start it as False.
        If p.Identical(polyline.Vertexes.Item(polyline.Vertexes.Count - 1)) Then
            'Pはポリラインの最後の頂点
            pointOnVertex = True
            Return polyline.Vertexes.Count - 1
        Else
            'ポリライン線分上にあるか？
            For i As Integer = 0 To polyline.Vertexes.Count - 1
                If p.Identical(polyline.Vertexes.Item(i)) Then
                    'Pはポリラインの頂点である
                    pointOnVertex = True
                    PointOnSdoPolyline = i
                    Exit For
                End If
                ' The last index has no following vertex, so the loop stops before the segment
                ' test.
                If i > polyline.Vertexes.Count - 2 Then
                    Exit For
                End If
                ' The polyline's line width is passed to the segment test together with the
                ' segment's two end vertices.
                If VALVIRIO.SystemDrawing.Model.Tube.PointOnLine(p, polyline.Vertexes.Item(i), polyline.Vertexes.Item(i + 1), polyline.LineWidth) Then
                    PointOnSdoPolyline = i
                    Exit For
                End If
            Next i
        End If
        Return PointOnSdoPolyline

    End Function

    ''' <summary>
    ''' チューブ中間ポイント
    ''' </summary>
    ''' <param name="shape">＜引数＞</param>
    ''' <returns>＜返り値＞</returns>
    Public Function GetSdoPolylineHalfPoint(ByVal shape As SdoShape, Optional ByRef lineDir As VALVIRIO.SystemDrawing.Model.GlobalModule.LineDirectionKeys = VALVIRIO.SystemDrawing.Model.GlobalModule.LineDirectionKeys.NONE) As SdoPoint

        ' Picks a label point for a tube polyline and reports, through lineDir, whether the
        ' segment it was taken from is horizontal or vertical. Special cases come first
        ' (outdoor-unit start, indoor-unit end, header joint), and any tube or shape they don't
        ' resolve falls back to the midpoint of the longest segment.
        Dim lenTmp As Double = 0.0#
        Dim baseLen As Double = 0.0#
        Dim sdoPntHalf As SdoPoint = New SdoPoint()

        Dim idxBasePnt As SdoPoint    '基準点
        Dim idxCalPnt As SdoPoint        '計算点
        Dim idx As Integer

        Dim isOutUnitFlg As Boolean = False
        If TypeOf shape.Tag Is VALVIRIO.SystemDrawing.Model.Tube Then
            Dim tubeItem As Model.Tube = CType(shape.Tag, Model.Tube)

            If tubeItem.InItems.Count > 0 AndAlso TypeOf tubeItem.InItems(0) Is VALVIRIO.SystemDrawing.Model.OutdoorUnit Then
                '室外機の場合、中間テキストを設定
                If tubeItem.OutItems.Count > 0 AndAlso Not TypeOf tubeItem.OutItems(0) Is VALVIRIO.SystemDrawing.Model.IndoorUnit Then
                    Dim outUnit As Model.OutdoorUnit = CType(tubeItem.InItems(0), Model.OutdoorUnit)
                    ' The base point is the end that touches the outdoor unit's pin, and the calc
                    ' point is its neighbour vertex.
                    If shape.Vertexes.Item(0).Identical(outUnit.Shape.Pin) Then
                        idxBasePnt = shape.Vertexes.Item(0)
                        idxCalPnt = shape.Vertexes.Item(1)
                    Else
                        idxBasePnt = shape.Vertexes.Item(shape.Vertexes.Count - 1)
                        idxCalPnt = shape.Vertexes.Item(shape.Vertexes.Count - 2)
                    End If
                    ' Special placement only happens when the base X is an odd multiple of 100,
                    ' such as 300; otherwise this case falls through to the later checks.
                    If idxBasePnt.X Mod 200 = 100 Then

                        If idxBasePnt.X.Equals(idxCalPnt.X) Then
                            ' For a vertical first segment the point sits 50 from the base toward
                            ' the neighbour. Example: base (300,400), calc (300,100) gives
                            ' (300,350).
                            Dim modY As Double = If(idxBasePnt.Y > idxCalPnt.Y, -50.0, 50.0)
                            sdoPntHalf = New SdoPoint((idxBasePnt.X + idxCalPnt.X) / 2, idxBasePnt.Y + modY)
                        Else
                            sdoPntHalf = New SdoPoint((idxBasePnt.X + idxCalPnt.X) / 2, (idxBasePnt.Y + idxCalPnt.Y) / 2)
                        End If
                        isOutUnitFlg = True
                    End If
                End If
                '室内機の場合、中央値を取得する
            ElseIf tubeItem.OutItems.Count > 0 AndAlso TypeOf tubeItem.OutItems(0) Is VALVIRIO.SystemDrawing.Model.IndoorUnit Then
                ' Reached only when the tube does not start at an outdoor unit; the end at the
                ' indoor unit's pin becomes the base.
                Dim indoor As Model.IndoorUnit = CType(tubeItem.OutItems(0), Model.IndoorUnit)

                If shape.Vertexes.Item(0).Identical(indoor.Shape.Pin) Then
                    idxBasePnt = shape.Vertexes.Item(0)
                    idxCalPnt = shape.Vertexes.Item(1)
                Else
                    idxBasePnt = shape.Vertexes.Item(shape.Vertexes.Count - 1)
                    idxCalPnt = shape.Vertexes.Item(shape.Vertexes.Count - 2)
                End If
                If idxBasePnt.X Mod 200 = 100 Then
                    sdoPntHalf = New SdoPoint((idxBasePnt.X + idxCalPnt.X) / 2, (idxBasePnt.Y + idxCalPnt.Y) / 2)
                    If idxBasePnt.X = idxCalPnt.X Then
                        ' A vertical segment's midpoint is shifted 5 toward the calc point.
                        ' Example: base (100,0), calc (100,200) gives (100,105).
                        sdoPntHalf.Y += If(idxBasePnt.Y < idxCalPnt.Y, 10, -10) * 0.5
                    End If
                    isOutUnitFlg = True
                End If
            End If
            'ヘッダージョイントの場合
            If Not isOutUnitFlg AndAlso tubeItem.InItems.Count = 1 AndAlso TypeOf tubeItem.InItems(0) Is VALVIRIO.SystemDrawing.Model.HeaderJoint Then
                Dim sdoImg As SdoImageShape = CType(tubeItem.InItems(0), VALVIRIO.SystemDrawing.Model.HeaderJoint).Shape
                ' If the first vertex lies on one of the joint's connect points, the segment at
                ' the far end is used instead, so the label sits away from the joint.
                If sdoImg.SearchFunctionPoint(shape.Vertexes.Item(0), SdoFunctionPointTypes.ConnectPoint, False, False, Nothing, Nothing) Then
                    idxBasePnt = shape.Vertexes.Item(shape.Vertexes.Count - 1)
                    idxCalPnt = shape.Vertexes.Item(shape.Vertexes.Count - 2)
                Else
                    idxBasePnt = shape.Vertexes.Item(0)
                    idxCalPnt = shape.Vertexes.Item(1)
                End If
                sdoPntHalf = New SdoPoint((idxBasePnt.X + idxCalPnt.X) / 2, (idxBasePnt.Y + idxCalPnt.Y) / 2)
                isOutUnitFlg = True
            End If
        End If

        ' Fallback: the midpoint of the longest segment. Strict ">" keeps the first of equally
        ' long segments.
        If Not isOutUnitFlg Then
            '最も長い線分の中間点
            For idx = 0 To shape.Vertexes.Count - 2
                lenTmp = Belnedex.DrawingObjects.SdoTools.GetPointDistance(shape.Vertexes.Item(idx), shape.Vertexes.Item(idx + 1))
                If lenTmp > baseLen Then
                    baseLen = lenTmp
                    idxBasePnt = shape.Vertexes.Item(idx)
                    idxCalPnt = shape.Vertexes.Item(idx + 1)
                End If
            Next
            sdoPntHalf = New SdoPoint((idxBasePnt.X + idxCalPnt.X) / 2, (idxBasePnt.Y + idxCalPnt.Y) / 2)
        End If
        ' Horizontal is tested first, so a segment with both coordinates equal reports Horizontal.
        If idxBasePnt.Y = idxCalPnt.Y Then
            lineDir = Model.GlobalModule.LineDirectionKeys.Horizontal
        ElseIf idxBasePnt.X = idxCalPnt.X Then
            lineDir = Model.GlobalModule.LineDirectionKeys.Vertical
        Else
            lineDir = Model.GlobalModule.LineDirectionKeys.None
        End If

        Return sdoPntHalf

    End Function
    ''' <summary>
    ''' 次の画面上で位置とサイズが同じSdoShape を返す
    ''' </summary>
    ''' <param name="startShape">＜引数＞</param>
    ''' <param name="reverse">＜引数＞</param>
    ''' <param name="EnteredTube">＜引数＞</param>
    ''' <returns></returns>
    Protected Function SearchNextPositionShape _
    (ByVal startShape As SdoShape, Optional ByVal reverse As Boolean = False, Optional ByVal EnteredTube As Boolean = False) As SdoShape

        '同じタイプの図形を左上から右下方向へソート
        Dim sls As New SortedList(Of Double, SdoShape)
        ' Both intervals are CanvasBlockCount*200, for example 1000 when the count is 5.
        Dim vInterval As Double = _activeSystem.CanvasBlockCount * 200
        Dim hInterval As Double = _activeSystem.CanvasBlockCount * 200

        For Each shape As SdoShape In _sdoActivePage.Shapes
            If shape.ShapeType = startShape.ShapeType AndAlso _
               shape.LayerKey = startShape.LayerKey AndAlso VALVIRIO.SystemDrawing.Model.GlobalModule.GetObjectType(startShape.Tag) = VALVIRIO.SystemDrawing.Model.GlobalModule.GetObjectType(shape.Tag) Then
                Dim shapePnt As SdoPoint
                Dim lineDir As VALVIRIO.SystemDrawing.Model.GlobalModule.LineDirectionKeys = VALVIRIO.SystemDrawing.Model.GlobalModule.LineDirectionKeys.NONE

                '配管の場合中間テキスト座標、それ以外は左上
                If Model.Tube.IsTubeShape(shape) Then
                    ' Tube shapes are placed by the active system's own GetSdoPolylineHalfPoint;
                    ' other shapes use their pin.
                    shapePnt = _activeSystem.GetSdoPolylineHalfPoint(shape, lineDir)
                Else
                    shapePnt = shape.Pin
                End If
                ' Ascending keys put larger Y first and, within equal Y, smaller X first. Example
                ' with intervals of 1000: (300,200) gives 300+800*1000 = 800300, and (100,400)
                ' gives 100+600*1000 = 600100, so the second sorts earlier.
                Dim sortKey As Double = shapePnt.X + (vInterval - shapePnt.Y) * hInterval
                'キーはユニークでないといけないので、ずらす
                Do While sls.ContainsKey(sortKey)
                    sortKey += 1
                Loop
                sls.Add(sortKey, shape)
            End If
        Next

        Do While sls.Count <> 0
            If (sls.ContainsValue(startShape)) Then
                ' Steps to the neighbour of startShape in key order, wrapping from the end to the
                ' start, or from the start to the end when reverse is set.
                Dim idx As Integer = sls.IndexOfValue(startShape)
                If reverse Then
                    idx -= 1
                    If idx < 0 Then
                        idx = sls.Count - 1
                    End If
                Else
                    idx += 1
                    If idx > sls.Count - 1 Then
                        idx = 0
                    End If
                End If

                ' Unless EnteredTube is set, tubes with Length > 0 are removed and the search runs
                ' again from startShape, so they are skipped. Example: list [A, T, B] starting at
                ' A, where T is such a tube, returns B.
                If TypeOf sls.Values(idx).Tag Is VALVIRIO.SystemDrawing.Model.Tube AndAlso CType(sls.Values(idx).Tag, VALVIRIO.SystemDrawing.Model.Tube).Length > 0 AndAlso Not EnteredTube Then
                    sls.RemoveAt(idx)
                Else
                    Return sls.Values(idx)
                End If
            End If
        Loop

        ' Reached once every candidate has been removed.
        Return Nothing
    End Function

#End Region

End Class
