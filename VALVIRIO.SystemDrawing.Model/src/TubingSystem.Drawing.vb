' Maintains shapes on a tubing system's page: status icons beside flow selectors and shutoff
' valves, the system border and report-area rectangles, control wiring, unit connection points,
' and comment text styling. Every method works through the shared _tubingSystem, mostly on its
' SdoPage.Shapes collection, and picks shapes by layer key and tag. The icon method matches icons
' already on the page before adding new ones and removes leftovers. It does not blindly redraw
' them all. Wiring refresh is handed to AutoWiring. Comment restyling ends with one
' RefreshInformationLayer call.
Imports VALVIRIO.SystemDrawing.GlobalModule
Imports Belnedex
Imports Belnedex.DrawingObjects
Imports XlsGenerator
Imports System.Math

Partial Public Class TubingSystemDrawing

    ''' <summary>
    ''' FS、SVのアイコンを描きます。
    ''' </summary>
    Public Sub DrawFsSvIcons(fs As FlowSelector, sv As ShutoffValve, layer As Integer, drawLds As Boolean, Optional withoutShape As SdoShape = Nothing)
        ' These locals are captured by the Where lambda below. That query is deferred, so they are
        ' read only when the icon scan's For Each runs.
        Dim iconLayerkey = layer
        Dim withoutShape2 = withoutShape
        ' Keys are the icon images to show. A value stays Nothing until an existing page icon is
        ' matched to it. Nothing left at the end means a new image shape is added.
        Dim imageDic As New Dictionary(Of Image, SdoShape)
        Dim pinCommon As New SdoPoint
        ' Step between icons. Each placed icon moves the anchor left by this amount, and icons are
        ' 10 wide, which leaves a 1-unit gap.
        Dim space As Integer = 11
        ' The owner object used to tag icons. It stays Nothing when both fs and sv are Nothing;
        ' the query then matches nothing and imageDic is empty, so the call changes nothing.
        Dim tag As Object = Nothing
        If (fs IsNot Nothing) Then
            ' With drawLds, the leak detector and interface icons are added, and the battery icon
            ' appears for a battery kit or any option. Without drawLds, only options produce the
            ' battery icon. Icons are laid out in imageDic's enumeration order.
            If drawLds Then
                If (fs.HasLeakDetector) Then imageDic.Add(My.Resources.d_leak, Nothing)
                If (fs.HasLeakDetectorInterface) Then imageDic.Add(My.Resources.d_leakIF, Nothing)
                If fs.HasLDIFBatteryKit OrElse fs.Options.Any Then
                    imageDic.Add(My.Resources.d_battery, Nothing)
                End If
            Else
                If fs.Options.Any Then
                    imageDic.Add(My.Resources.d_battery, Nothing)
                End If
            End If
            tag = fs
            ' Multi selectors anchor on function point index 2. With fewer than three points there
            ' is no anchor. The list is cleared, so every matching existing icon lands in
            ' removeList.
            If fs.Master.IsMulti Then
                '座標の計算。もともと配置されているアイコンがあればそこに合わせる。なければLD端子の下に並べる。
                If fs.Shape.FunctionPoints.Count < 3 Then
                    imageDic.Clear()
                Else
                    pinCommon = fs.Shape.FunctionPoints(2).Location
                    ' Offsets move the anchor off the point. For up and right, the anchor also
                    ' shifts right by (count-1)*space because icons are laid out leftward from it.
                    ' Example: three icons facing up from X=100 give an anchor of 132 and icon
                    ' pins at 132, 121 and 110.
                    Select Case fs.Direction
                        Case FlowSelectorDirectionKeys.down
                            'もともとのアイコンの左上にくる
                            pinCommon.X -= 10
                            pinCommon.Y += 5
                        Case FlowSelectorDirectionKeys.up
                            'もともとのアイコンの左下にくる
                            pinCommon.X += 10
                            pinCommon.X += (imageDic.Count - 1) * space
                            pinCommon.Y -= 5
                        Case FlowSelectorDirectionKeys.left
                            'もともとのアイコンの下にくる
                            pinCommon.X += 5
                            pinCommon.Y += 10
                        Case FlowSelectorDirectionKeys.right
                            'もともとのアイコンの左上にくる
                            pinCommon.X -= 5
                            pinCommon.X += (imageDic.Count - 1) * space
                            pinCommon.Y -= 10
                    End Select
                End If
            Else
                ' Single selectors put the first icon 10 left of the shape pin and 10 further in
                ' Y.
                pinCommon.X = fs.Shape.Pin.X - 10
                pinCommon.Y = fs.Shape.Pin.Y + 10
            End If
        ElseIf (sv IsNot Nothing) Then
            If drawLds Then
                If (sv.HasLeakDetector) Then imageDic.Add(My.Resources.d_leak, Nothing)
                If (sv.HasLeakDetectorInterface) Then imageDic.Add(My.Resources.d_leakIF, Nothing)
                If sv.HasLDIFBatteryKit OrElse sv.Options.Any Then
                    imageDic.Add(My.Resources.d_battery, Nothing)
                End If
            Else
                If sv.Options.Any Then
                    imageDic.Add(My.Resources.d_battery, Nothing)
                End If
            End If
            tag = sv
            ' Valves use the same pin offset as single flow selectors.
            pinCommon.X = sv.Shape.Pin.X - 10
            pinCommon.Y = sv.Shape.Pin.Y + 10
        End If

        'もともとあるアイコン（画像が同じもの）を取得
        Dim icons = _tubingSystem.SdoPage.Shapes.Where(Function(sh As SdoShape) As Boolean
                                                           If sh.LayerKey <> iconLayerkey Then Return False
                                                           If TypeOf sh IsNot SdoImageShape Then Return False
                                                           If withoutShape2 IsNot Nothing AndAlso (sh Is withoutShape2) Then Return False
                                                           If tag Is Nothing OrElse sh.Tag Is Nothing OrElse Not TypeOf sh.Tag Is FlowSelector _
                                                               AndAlso Not TypeOf sh.Tag Is ShutoffValve Then Return False
                                                           If sh.Tag IsNot tag Then Return False
                                                           Return True
                                                       End Function)
        ' Unwanted icons are collected here and removed only after placement, because icons is a
        ' deferred query over the same Shapes collection.
        Dim removeList As New List(Of SdoShape)

        For Each sh As SdoShape In icons
            If TypeOf sh Is SdoImageShape Then
                Dim img = CType(sh, SdoImageShape)
                ' An existing icon is reused when its Image is a wanted key not yet claimed. A
                ' second icon with the same image, or one whose image is no longer wanted, is
                ' removed.
                If imageDic.ContainsKey(img.Image) AndAlso imageDic(img.Image) Is Nothing Then
                    imageDic(img.Image) = img
                Else
                    removeList.Add(img)
                End If
            End If
        Next
        For Each kv In imageDic
            Dim img As SdoShape = Nothing
            ' New icons are 10x10, pinned at their right-top corner, locked against moving and
            ' resizing, and tagged with the owner so later calls find them. Reused icons only move
            ' to the anchor and layer.
            If kv.Value Is Nothing Then
                img = _tubingSystem.SdoPage.Shapes.AddImage(pinCommon, kv.Key, iconLayerkey)
                img.Width = 10
                img.Height = 10
                img.PinType = SdoShapePinTypes.RightTop
                img.MoveLocked = True
                img.SizeLocked = True
                img.Tag = tag
            Else
                img = kv.Value
                img.Pin = pinCommon
                img.LayerKey = iconLayerkey
            End If
            img.Refresh()
            ' Each following icon is placed one space to the left of the previous one.
            pinCommon.X -= space
        Next

        For i As Integer = removeList.Count - 1 To 0 Step -1
            Dim toRemove = removeList(i)
            _tubingSystem.SdoPage.Shapes.Remove(toRemove, True)
        Next
    End Sub

#Region "Joint情報テキストの表示"
    ''' <summary>
    ''' Joint情報テキストの表示
    ''' </summary>
    ''' <remarks>基本的にUIスレッドで実行してください。</remarks>
    Private Sub RefreshJointsInformationTexts_OLD()
        ' Adds a dark green "[n]model" label for each branch that has a shape and master. n is
        ' IndexOf+1, so index 0 shows "[1]". The text is created at the pin, then the pin is
        ' nudged and the pin type chosen by branch direction, which sets the label's anchor
        ' corner.
        For Each br In _tubingSystem.Branches.ToList
            If Not br.Shape Is Nothing And Not br.Master Is Nothing Then
                Dim pin As New SdoPoint(br.Shape.Pin.X, br.Shape.Pin.Y)
                Dim text As String = "[" & (br.IndexOf + 1).ToString & "]" & br.Master.ModelName
                Dim txtshape = _tubingSystem.SdoPage.Shapes.AddText(pin.X, pin.Y, text)
                Select Case br.Direction
                    Case ManualBranchDirectionKeys.LeftDown, ManualBranchDirectionKeys.RightDown
                        pin.Y += 3
                        txtshape.PinType = SdoShapePinTypes.LeftBottom
                    Case ManualBranchDirectionKeys.LeftUp, ManualBranchDirectionKeys.RightUp
                        pin.Y -= 5
                        txtshape.PinType = SdoShapePinTypes.LeftTop
                    Case ManualBranchDirectionKeys.TopLeft, ManualBranchDirectionKeys.BottomLeft
                        pin.X += 5
                        txtshape.PinType = SdoShapePinTypes.LeftBottom
                    Case ManualBranchDirectionKeys.TopRight, ManualBranchDirectionKeys.BottomRight
                        pin.X -= 3
                        txtshape.PinType = SdoShapePinTypes.RightBottom
                End Select
                txtshape.Pin = pin
                txtshape.TextFontName = GlobalModule.SpgDrawingConfig.InformationFontName
                txtshape.TextFontHeight = 12
                txtshape.TextColor = Color.DarkGreen
                txtshape.Refresh()
            End If
        Next

        ' Header joints get the same kind of label. It is always 10 further in Y, anchored at its
        ' left-top, and uses Master.Model rather than ModelName.
        For Each hj In _tubingSystem.HeaderJoints.ToList
            If Not hj.Shape Is Nothing And Not hj.Master Is Nothing Then
                Dim pin As New SdoPoint(hj.Shape.Pin.X, hj.Shape.Pin.Y)
                pin.Y += 10
                Dim text As String = "[" & (hj.IndexOf + 1).ToString & "]" & hj.Master.Model
                Dim txtshape = _tubingSystem.SdoPage.Shapes.AddText(pin.X, pin.Y, text)
                txtshape.PinType = SdoShapePinTypes.LeftTop
                txtshape.TextFontName = GlobalModule.SpgDrawingConfig.InformationFontName
                txtshape.TextFontHeight = 12
                txtshape.TextColor = Color.DarkGreen
                txtshape.Refresh()
            End If
        Next

    End Sub

    ''' <summary>
    ''' システム枠を更新します。
    ''' </summary>
    Public Sub UpdateSystemBorder()
        ' Existing border and free-effect shapes are removed first, so they are not counted in the
        ' bounds below.
        Dim rgn As New SdoRectRegion
        ' The X1/Y1 = Double.MaxValue and X2/Y2 = Double.MinValue checks below read as "no shape
        ' set this edge".
        rgn.InitMaxMin()
        Dim count As Integer = 0
        _tubingSystem.Drawing.RemoveShapesByLayerKey(_tubingSystem.SdoPage, ReservedLayerKeys.SystemBorder)
        _tubingSystem.Drawing.RemoveShapesByLayerKey(_tubingSystem.SdoPage, ReservedLayerKeys.FreeEffect)

        For Each sdoshp As SdoShape In _tubingSystem.SdoPage.Shapes
            ' Layers 255, 5 and 500 are not counted. Each edge is taken on its own and only if it
            ' lies on the paper, so a shape partly off the page still widens its on-page edges.
            If sdoshp.LayerKey = 255 OrElse sdoshp.LayerKey = 5 OrElse sdoshp.LayerKey = 500 Then Continue For
            If sdoshp.RectRegion.X1 < rgn.X1 And sdoshp.RectRegion.X1 >= 0 Then
                rgn.X1 = sdoshp.RectRegion.X1
            End If
            If sdoshp.RectRegion.Y1 < rgn.Y1 And sdoshp.RectRegion.Y1 >= 0 Then
                rgn.Y1 = sdoshp.RectRegion.Y1
            End If
            If sdoshp.RectRegion.X2 > rgn.X2 And sdoshp.RectRegion.X2 <= _tubingSystem.SdoPage.PaperSize.Width Then
                rgn.X2 = sdoshp.RectRegion.X2
            End If
            If sdoshp.RectRegion.Y2 > rgn.Y2 And sdoshp.RectRegion.Y2 <= _tubingSystem.SdoPage.PaperSize.Height Then
                rgn.Y2 = sdoshp.RectRegion.Y2
            End If
            ' count counts shapes considered, not edges accepted. An edge can keep its fallback
            ' even when count is nonzero.
            count += 1
            sdoshp = Nothing
        Next

        ' An edge that no shape set falls back to the paper edge: 0 for left/top, the paper width
        ' or height for right/bottom.
        If rgn.X1 = Double.MaxValue Then
            rgn.X1 = 0
        End If
        If rgn.Y1 = Double.MaxValue Then
            rgn.Y1 = 0
        End If
        If rgn.X2 = Double.MinValue Then
            rgn.X2 = _tubingSystem.SdoPage.PaperSize.Width
        End If
        If rgn.Y2 = Double.MinValue Then
            rgn.Y2 = _tubingSystem.SdoPage.PaperSize.Height
        End If

        rgn.Optimize()
        Dim borderRect As SdoShape = Nothing
        ' The border is drawn only with at least one counted shape and at least one outdoor,
        ' indoor, ventilator or ERV kit unit. The region snaps outward to a 200 grid: left/top
        ' round down, right/bottom round up. Example: X1=350 gives 200, X2=401 gives 600, and
        ' X2=400 stays 400. With Double operands, \ first rounds them to Long.
        If count > 0 Then
            If _tubingSystem.OutdoorUnits.Any OrElse _tubingSystem.IndoorUnits.Any OrElse _tubingSystem.Ventilators.Any OrElse _tubingSystem.ERVKits.Any Then
                rgn.X1 = CType((rgn.X1 \ 200) * 200, Long)
                rgn.Y2 = CType(((rgn.Y2 - 1) \ 200) * 200 + 200, Long)
                rgn.X2 = CType(((rgn.X2 - 1) \ 200) * 200 + 200, Long)
                rgn.Y1 = CType((rgn.Y1 \ 200) * 200, Long)
                borderRect = _tubingSystem.SdoPage.Shapes.AddRectangle(rgn.X1, rgn.Y1, rgn.X2, rgn.Y2, 105)
                borderRect.LineColor = GlobalModule.SpgDrawingConfig.SystemBorderColor
                ' The border is ordered against the last grid shape only while that shape is still
                ' on the page.
                If Not _tubingSystem.LastGridShape Is Nothing AndAlso _tubingSystem.SdoPage.Shapes.Contains(_tubingSystem.LastGridShape) Then
                    _tubingSystem.SdoPage.Shapes.SetOrderFront(borderRect, _tubingSystem.LastGridShape)
                End If
                borderRect.Refresh()
                ' BorderRect keeps the snapped region. Nothing means no border rectangle was
                ' drawn.
                _tubingSystem.BorderRect = rgn
            Else
                _tubingSystem.BorderRect = Nothing
            End If
        Else
            _tubingSystem.BorderRect = Nothing
        End If

        ' The report-area rectangle is drawn only when background settings exist for this system
        ' and active floor and the report background is on.
        Dim ubg = _tubingSystem.Document.BackGroundCollection.GetItem(ToolMode.TubingSystem, _tubingSystem.Key, _tubingSystem.ActiveFloorKey)
        If ubg IsNot Nothing AndAlso ubg.IsReportBGOn Then
            Dim rgns As SdoRectRegion = Nothing
            ' Starts from the stored report rectangle. 機器設置範囲 swaps in rgn: the snapped border
            ' region, or the unsnapped or paper fallback when no border was drawn. ブロック全体 uses the
            ' whole original paper. The other types keep the stored rectangle.
            rgns = ubg.ReportBGRect
            Select Case ubg.ReportBGDrawType
                Case ReportBGDrawType.機器設置範囲
                    rgns = rgn
                Case ReportBGDrawType.ブロック全体
                    rgns.X1 = 0
                    rgns.X2 = _tubingSystem.SdoPage.PaperOriginalSize.Width
                    rgns.Y1 = 0
                    rgns.Y2 = _tubingSystem.SdoPage.PaperOriginalSize.Height
                    rgns.Optimize()
                Case ReportBGDrawType.背景図全体
                Case ReportBGDrawType.全表示物が映る範囲
                Case ReportBGDrawType.手動設定
            End Select
            rgns.Optimize()
            Dim reportBorder As SdoShape = Nothing
            reportBorder = _tubingSystem.SdoPage.Shapes.AddRectangle(rgns.X1, rgns.Y1, rgns.X2, rgns.Y2, 105)
            reportBorder.LineColor = Color.FromArgb(255, 176, 255)
            reportBorder.LineWidth = 1
            ' The string tag marks this rectangle as the report sheet area. Its print line widths
            ' are cleared.
            reportBorder.Tag = "ReportsSheetArea"
            reportBorder.LinePrintWidth.Items.Clear()
            If Not borderRect Is Nothing AndAlso _tubingSystem.SdoPage.Shapes.Contains(borderRect) Then
                _tubingSystem.SdoPage.Shapes.SetOrderFront(reportBorder, borderRect)
            End If
            reportBorder.Refresh()
        End If
    End Sub


#End Region

#Region "管路とラインデコレーションの表示"

    ''' <summary>
    ''' 制御線の表示を更新する
    ''' </summary>
    Public Sub RefreshControlWiringDecoration()
        Dim control As New AutoWiring(_tubingSystem)
        ' Central Controls systems only get decoration. Separate-floor manual wiring gets
        ' decoration, plus the defrost line for large PAC. All other systems are fully regenerated
        ' through Create.
        If _tubingSystem.SystemName = "Central Controls" Then
            control.DrawWiringDecoration(False, -1)
            Exit Sub
        End If
        If _tubingSystem.SeparateFloorManualWiringFlag Then
            control.DrawWiringDecoration(False, -1)
            If _tubingSystem.isLargePAC Then
                control.CreateDefrostLine_PAC(False)
            End If
        Else
            control.Create(False, -1)
        End If
    End Sub

    ''' <summary>
    ''' 後継の「RefreshControlWiringDecoration」を使用してください。
    ''' </summary>
    <Obsolete("RefreshControlWiringDecorationを使用してください。")>
    Public Sub RefreshGroupControlWires()
    End Sub

    ''' <summary>
    ''' 制御線の表示を更新する
    ''' </summary>
    Public Sub RefreshControlWire()
        ' Always regenerates through Create, unlike RefreshControlWiringDecoration, which checks
        ' the system name and manual wiring flag.
        Dim control As New AutoWiring(_tubingSystem)
        control.Create(False, -1)
    End Sub

    ''' <summary>
    ''' Resets unit connection function points, but only in refrigerant piping mode. None means the
    ''' system's current input mode is used; any other mode does nothing.
    ''' </summary>
    Public Sub RefreshUnitFunctionPoints(Optional inputMode As InputModeTypes = InputModeTypes.None)

        If inputMode = InputModeTypes.None Then
            inputMode = _tubingSystem.InputMode
        End If

        Select Case inputMode
            Case InputModeTypes.冷媒配管
                For Each ou In _tubingSystem.OutdoorUnits
                    If ou.Shape Is Nothing Then Continue For
                    With ou.Shape
                        ' An outdoor unit with zero or one point is reset to a single ConnectPoint
                        ' at its pin, so the point follows the shape. Units with more points are
                        ' left alone. The exception is a custom system division with an LC or RAC
                        ' master, which collapses the points to one.
                        If .FunctionPoints.Count <= 1 Then
                            .FunctionPoints.Clear()
                            .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, .Pin.X, .Pin.Y, 0, False, False, "")
                            .Refresh()
                        Else
                            If Not _tubingSystem.SystemDivision Is Nothing AndAlso _tubingSystem.SystemDivision.IsCustom AndAlso Not ou.Master Is Nothing Then
                                If ou.Master.IsLC OrElse ou.Master.IsRAC Then
                                    .FunctionPoints.Clear()
                                    .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, .Pin.X, .Pin.Y, 0, False, False, "")
                                    .Refresh()
                                Else
                                    If ou.Master.IsIMS Then
                                    End If
                                End If
                            End If
                        End If
                    End With
                Next

                If _tubingSystem.isLargePAC Then
                    ' In large PAC systems, only the first unit of each group, when it has a
                    ' shape, gets the same zero-or-one reset.
                    _tubingSystem.LargePACUnits.Values.Where(Function(ls) ls.Units.Any AndAlso ls.Units.First.Shape IsNot Nothing).Select(Function(fu) fu.Units.First).ToList.ForEach(
                    Sub(ou)
                        With ou.Shape
                            If .FunctionPoints.Count <= 1 Then
                                .FunctionPoints.Clear()
                                .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, .Pin.X, .Pin.Y, 0, False, False, "")
                                .Refresh()
                            End If
                        End With
                    End Sub)
                End If

                For Each iu In _tubingSystem.IndoorUnits
                    If iu.Shape Is Nothing Then Continue For
                    With iu.Shape
                        ' Indoor points are always rebuilt from scratch. A large PAC unit with
                        ' detail gets one point per system: 10 either side of the pin for two, or
                        ' 20 apart for three. Example: pin Y=100 with three systems gives 120, 100
                        ' and 80. Any other SystemCount leaves no points.
                        .FunctionPoints.Clear()
                        If iu.IsLargePAC AndAlso Not _tubingSystem.LargePACDetail Is Nothing Then
                            Select Case _tubingSystem.LargePACDetail.SystemCount
                                Case 1
                                    .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, .Pin.X, .Pin.Y, 0, False, False, "")
                                Case 2
                                    .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, .Pin.X, .Pin.Y + 10, 0, False, False, "")
                                    .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, .Pin.X, .Pin.Y - 10, 0, False, False, "")
                                Case 3
                                    .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, .Pin.X, .Pin.Y + 20, 0, False, False, "")
                                    .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, .Pin.X, .Pin.Y, 0, False, False, "")
                                    .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, .Pin.X, .Pin.Y - 20, 0, False, False, "")
                            End Select
                        Else
                            .FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, .Pin.X, .Pin.Y, 0, False, False, "")
                        End If
                        .Refresh()
                    End With
                Next

                ' Header joints rebuild their own points.
                For Each hj In _tubingSystem.HeaderJoints
                    hj.RefreshFunctionPoints()
                Next
        End Select

    End Sub

    Public Sub RefrectionCommentFontHeight(setHeight As Single, setFont As String, setStyle As FontStyle, setColor As Color, Optional isOutdoor As Boolean = False, Optional isIndoor As Boolean = False, Optional isTube As Boolean = False, Optional isBranch As Boolean = False, Optional isHeader As Boolean = False, Optional isSolenoid As Boolean = False)
        ' Exits when every argument is at its "no change" value: height 0, empty font, style 0 and
        ' Transparent color.
        If setHeight = 0 AndAlso setFont = "" AndAlso setStyle = 0 AndAlso setColor = Color.Transparent Then Exit Sub

        ' 反映処理
        Dim refrectionItem As Boolean = False
        For Each sf In _tubingSystem.SdoPage.Shapes
            If sf.ShapeType = SdoShapeTypes.テキスト AndAlso sf.Tag IsNot Nothing AndAlso TypeOf sf.Tag Is Comment Then
                Dim cmt As Comment = CType(sf.Tag, Comment)
                Dim txt As SdoTextShape = CType(sf, SdoTextShape)

                refrectionItem = False
                ' The category comes from layer key and comment status. Layer 102 holds tube
                ' descriptions and 108 holds OU/IU model numbers. On layer 120, joint numbers are
                ' split by owner type into branch, header and solenoid. The combinations are
                ' distinct, so at most one flag decides, and other owner types stay False.
                If sf.LayerKey = 102 AndAlso cmt.Status = SystemDrawing.Model.CommentStatusKeys.TubeDescription Then refrectionItem = isTube
                If sf.LayerKey = 108 AndAlso cmt.Status = SystemDrawing.Model.CommentStatusKeys.OU_ModelNumber Then refrectionItem = isOutdoor
                If sf.LayerKey = 108 AndAlso cmt.Status = SystemDrawing.Model.CommentStatusKeys.IU_ModelNumber Then refrectionItem = isIndoor
                If sf.LayerKey = 120 AndAlso cmt.Status = SystemDrawing.Model.CommentStatusKeys.JointsNumber Then
                    Select Case GlobalModule.GetObjectType(cmt.OwnerObject)
                        Case ObjectTypeKeys.分岐菅 : refrectionItem = isBranch
                        Case ObjectTypeKeys.ヘッダー : refrectionItem = isHeader
                        Case ObjectTypeKeys.電磁弁 : refrectionItem = isSolenoid
                    End Select
                End If

                If refrectionItem Then
                    ' Height, font and color change only when set, but the style is always
                    ' written. Example: a call with only setColor and setStyle 0 also resets the
                    ' text to Regular.
                    If setHeight > 0 Then txt.TextFontHeight = setHeight
                    If setFont <> "" Then txt.TextFontName = setFont
                    If setColor <> Color.Transparent Then txt.TextColor = setColor
                    txt.TextFontStyle = setStyle
                    txt.Refresh()
                End If
            End If
        Next

        ' 描画更新
        RefreshInformationLayer(False, False)
    End Sub

#End Region

End Class
