' Draws annotations on the auto-wiring diagram and provides grid and tick-mark helpers for it. The
' annotations are leak detector icons, horizontal and vertical wiring labels, U1U2 labels, and AB
' and group-code labels. Every shape is added to the shared _ts page's Shapes collection and
' refreshed after its properties are set. The U1U2 and group labels are built through
' drawWiringText. The Tag of the owner shape decides offsets, group names and which icon tag is
' attached. The grid helpers snap pin positions to 200-unit blocks and rank the rows those blocks
' form.
Imports System.Drawing
Imports Belnedex
Imports Belnedex.CadDrawing
Imports Belnedex.Drawing
Imports Belnedex.DrawingObjects
Imports Belnedex.ExBook.Blueprint
Imports Belnedex.ExBook.EC
Imports MultiLanguageUtility
Imports VALVIRIO.MultiLanguageManage
Imports VALVIRIO.SpecificationsAssist
Imports VALVIRIO.SystemDrawing
Imports VALVIRIO.SystemDrawing.Model.SdoShapeRefreshEventArgs
Imports TD.SandardTools

Partial Public Class AutoWiring

#Region "fields"

    ''' <summary>リモコン辺の枡の大きさの1/2</summary>
    Protected Const _remoteControlSize As Double = 30.0

#End Region

#Region "Method"

#Region "draw"

    ''' <summary>
    ''' オプション品(リーク検知器)の描画
    ''' </summary>
    ''' <param name="ownerShape">対象のシェイプ</param>
    ''' <param name="ldifShape">オプション品としてのリーク検知ユニットオブジェクト</param>
    ''' <param name="targetlayer">描画レイヤー</param>
    ''' <remarks></remarks>
    Private Function drawOptLeakDetector(ownerShape As SdoShape, ldifShape As SdoShape, targetlayer As ReservedLayerKeys) As SdoShape
        ' Without an existing unit shape, the icon is anchored just left of and below the owner's
        ' rectangle and then nudged by equipment type. With one, it is anchored off that shape
        ' instead.
        Dim pos As SdoPoint
        If ldifShape Is Nothing Then
            pos = New SdoPoint(ownerShape.RectRegion.X1 - ldSize / 2, ownerShape.RectRegion.Y2 + ldSize / 2)
            If TypeOf ownerShape.Tag Is IndoorUnit Then
                ' Indoor units shift 15 left and 4 up; multi flow selectors shift 20 left and 4
                ' up; single flow selectors and shutoff valves shift left by _remoteControlSize
                ' (30).
                pos.X -= 15
                pos.Y -= 4
            ElseIf TypeOf ownerShape.Tag Is FlowSelector Then
                If CType(ownerShape.Tag, FlowSelector).Master.IsMulti Then
                    pos.X -= 20
                    pos.Y -= 4
                Else
                    pos.X -= _remoteControlSize
                End If
            ElseIf TypeOf ownerShape.Tag Is ShutoffValve Then
                pos.X -= _remoteControlSize
            End If

        Else
            pos = New SdoPoint(ldifShape.RectRegion.X1 - ldSize / 2, ldifShape.RectRegion.Y2 + ldSize / 2)
            ' Flow selectors and shutoff valves get a further 10 to the left of the existing unit
            ' shape; other owners use the anchor unchanged.
            If TypeOf ownerShape.Tag Is FlowSelector OrElse TypeOf ownerShape.Tag Is ShutoffValve Then pos.X -= 10
        End If

        ' 画像読み込み
        Dim img As Image = _ts.Document.ImageManager.GetImage("leakdetector")

        ' 画像描画
        Dim imgShape As SdoImageShape = _ts.SdoPage.Shapes.AddImage(pos, img, targetlayer)
        ' The pin is bottom-right, so pos marks the icon's lower right corner.
        imgShape.PinType = SdoShapePinTypes.RightBottom
        ' The longer side is scaled to ldSize and the shorter side keeps the image's proportions.
        ' For example, a 40x20 image gives width ldSize and height ldSize*0.5.
        If img.Width > img.Height Then
            imgShape.Width = ldSize
            imgShape.Height = ldSize * (img.Height / img.Width)
        Else
            imgShape.Height = ldSize
            imgShape.Width = ldSize * (img.Width / img.Height)
        End If

        ' The tag records the owner and the accessory type. An owner of any other type leaves the
        ' icon without a tag.
        If TypeOf ownerShape.Tag Is IndoorUnit Then
            Dim iacon As New IuAccIcon
            iacon.OwnerIU = CType(ownerShape.Tag, IndoorUnit)
            iacon.Type = IuAccType.Iu_LeacDetectorr
            imgShape.Tag = iacon
        ElseIf TypeOf ownerShape.Tag Is FlowSelector Then
            Dim fsacon As New FsSvAccIcon
            fsacon.OwnerFS = CType(ownerShape.Tag, FlowSelector)
            fsacon.Type = FsSvAccType.LeakDetector
            imgShape.Tag = fsacon
        ElseIf TypeOf ownerShape.Tag Is ShutoffValve Then
            Dim fsacon As New FsSvAccIcon
            fsacon.OwnerSV = CType(ownerShape.Tag, ShutoffValve)
            fsacon.Type = FsSvAccType.LeakDetector
            imgShape.Tag = fsacon
        End If

        imgShape.Refresh()

        Return imgShape
    End Function

    ''' <summary>
    ''' 配線部に垂直の文字を描画
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <param name="text"></param>
    ''' <param name="layer"></param>
    ''' <param name="textColor"></param>
    ''' <param name="isReport"></param>
    ''' <param name="pinType"></param>
    Protected Sub drawWiringVerticalText(x As Integer, y As Integer, text As String, layer As ReservedLayerKeys, textColor As Color, isReport As Boolean,
                                         Optional pinType As SdoShapePinTypes = SdoShapePinTypes.LeftTop)
        '20140902 追加 start
        Dim offsetX As Decimal = 0D
        Dim offsetY As Decimal = 0D

        ' Both branches leave the offsets at zero, so the text is placed exactly at (x, y).
        If isReport Then
            offsetX = 0D
            offsetY = 0D
        End If

        Dim dtm As SdoTextShape = _ts.SdoPage.Shapes.AddText(Decimal.Add(x, offsetX), Decimal.Add(y, offsetY), text, layer)
        dtm.LineStyle = Drawing2D.DashStyle.Solid
        dtm.TextColor = textColor
        dtm.TextFontName = SpgDrawingConfig.InformationFontName
        dtm.TextFontHeight = 10
        dtm.PinType = pinType
        ' The text is rotated 90 degrees but otherwise uses the same font, size and line style as
        ' drawWiringText.
        dtm.Angle = 90
        dtm.Refresh()

    End Sub

    ''' <summary>
    ''' 配線部に文字を描画
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <param name="text"></param>
    ''' <param name="layer"></param>
    ''' <param name="textColor"></param>
    ''' <param name="pinType"></param>
    Protected Function drawWiringText(x As Integer, y As Integer, text As String, layer As ReservedLayerKeys, textColor As Color, Optional pinType As SdoShapePinTypes = SdoShapePinTypes.LeftTop, Optional isRightArrign As Boolean = False) As SdoTextShape

        ' Text is 10 high in the information font. Right alignment is applied only when
        ' isRightArrign is set; otherwise the shape's default alignment stays.
        Dim dtm As SdoTextShape = _ts.SdoPage.Shapes.AddText(x, y, text, layer)
        dtm.LineStyle = Drawing2D.DashStyle.Solid
        dtm.TextColor = textColor
        dtm.TextFontName = SpgDrawingConfig.InformationFontName
        dtm.TextFontHeight = 10
        dtm.PinType = pinType
        If isRightArrign Then
            dtm.TextHAligin = SdoTextHAlignTypes.右揃え
        End If
        dtm.Refresh()

        Return dtm
    End Function

    ''' <summary>
    ''' Places the U1U2 label 30 right of whichever point is further left and 5 above the target.
    ''' For example, target (300,100) and next (120,100) give (150,95).
    ''' </summary>
    Private Sub drawWiringU1U2Text(targetPos As Point, nextPos As Point)
        '20140210
        Dim tmpX As Integer = targetPos.X
        If tmpX > nextPos.X Then
            tmpX = nextPos.X
        End If

        Dim dtm As SdoTextShape = drawWiringText(tmpX + 30, targetPos.Y - 5, U1U2Str, mainLayer, Color.DarkGreen)
        ' Each label is also collected in u1u2TextShapeTempList so it can be reached after
        ' drawing.
        u1u2TextShapeTempList.Add(dtm)
    End Sub

    ''' <summary>
    ''' 配線部に文字を描画
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <param name="shape"></param>
    ''' <param name="layer"></param>
    Private Sub drawWiringGroupText(x As Integer, y As Integer, shape As SdoShape, layer As ReservedLayerKeys, ByRef groupNameList As IndoorUnitGroups, Optional systemName As String = "")

        Dim abText As SdoTextShape = Nothing
        If IsVRF Then
            ' The AB label sits below the group code: y+15 against y-4 for VRF, and y+12 against
            ' y-2 otherwise. This keeps the gap between them at 19 or 14.
            abText = drawWiringText(x + 5, y + 15, ABStr, layer, Color.Red)
        Else
            abText = drawWiringText(x + 5, y + 12, ABStr, layer, Color.Red)
        End If


        If abText IsNot Nothing Then
            ' Tagging with ABwire lets these labels be identified with that view option.
            abText.Tag = InstDiagramViewOption.ABwire
        End If

        Dim GroupName As String = String.Empty
        ' Only indoor units, ventilators and ERV kits supply a group name; any other tag leaves it
        ' empty.
        If TypeOf shape.Tag Is IndoorUnit Then
            GroupName = CType(shape.Tag, IndoorUnit).GroupName
        ElseIf TypeOf shape.Tag Is Ventilator Then
            GroupName = CType(shape.Tag, Ventilator).GroupName
        ElseIf TypeOf shape.Tag Is ERVKit Then
            GroupName = CType(shape.Tag, ERVKit).GroupName
        End If

        ' The code reads "<entry for GroupName>:<GroupName>". A non-empty systemName is prefixed
        ' as "<system>:<entry>:<name>".
        Dim driveCode As String = String.Format("{0}:{1}", groupNameList(GroupName), GroupName)
        If Not String.IsNullOrEmpty(systemName) Then
            driveCode = systemName & ":" & driveCode
        End If

        Dim groupDtm As SdoTextShape = Nothing
        If IsVRF Then

            groupDtm = drawWiringText(x + 5, y - 4, driveCode, layer, Color.Red)
        Else
            groupDtm = drawWiringText(x + 5, y - 2, driveCode, layer, Color.Red)
        End If
        If groupDtm IsNot Nothing Then
            groupDtm.Tag = InstDiagramViewOption.ABwire
        End If

    End Sub

#End Region

#Region "GridBlock"
    ''' <summary>
    ''' Rows are 200 units tall. For example, Y=450 gives Truncate(2.25)=2.
    ''' </summary>
    Private Function GetGridRowNo(location As SdoPoint) As Double
        Return Math.Truncate(location.Y / 200.0)
    End Function

    Private Function GetConvertBlockLineNumber(location As SdoPoint) As Double
        ' Returns the centre line of the row, so row 2 gives 500.
        Return GetGridRowNo(location) * 200.0 + 100.0
    End Function

    ''' <summary>
    ''' Snaps down to the block start, so 450 becomes 400. Because Truncate rounds toward zero, -50
    ''' becomes 0, not -200.
    ''' </summary>
    Private Function GetBlockNumber(value As Double) As Double
        Return Math.Truncate(value / 200.0) * 200.0
    End Function

    Public Function GetConvertBlockLineSdoPoint(location As SdoPoint, Optional isConvertX As Boolean = False) As SdoPoint
        ' Y is always snapped; X is snapped only when isConvertX is set.
        location.Y = GetBlockNumber(location.Y)

        If isConvertX Then
            location.X = GetBlockNumber(location.X)
        End If
        Return location
    End Function

    Private Function GetGridRowNoList(rootList As List(Of SdoShape)) As Dictionary(Of Double, Integer)
        ' Outdoor unit shapes are excluded, so only the other equipment defines rows.
        Dim traceLineNoList = From query In rootList
                              Where TypeOf query.Tag IsNot OutdoorUnit
                              Select New With {
                                  .Location = GetConvertBlockLineSdoPoint(query.Pin)
                              }

        Dim odus = From query In rootList
                   Select New With {
                       .Location = GetConvertBlockLineSdoPoint(query.Pin)
                   }

        Dim ret As Dictionary(Of Double, Integer) = New Dictionary(Of Double, Integer)

        Dim n As Integer = 0
        ' Rows are ranked from largest snapped Y down, starting at 0. For example, pins at Y 450,
        ' 420 and 130 give {400:0, 0:1}.
        For Each g As System.Linq.IGrouping(Of Double, Object) In traceLineNoList.GroupBy(Function(i) i.Location.Y).OrderByDescending(Function(grp) grp.Key)
            ret.Add(g.Key, n)
            n += 1
        Next

        Return ret
    End Function

    Private Function GetDeadEndLineNo(outdoorUnitGridBlockPoint As SdoPoint, masterIndoorUnitGridBlockPoint As SdoPoint, Optional isTopOrBottom As Boolean = False) As List(Of Integer)

        '20140224 垂直の配管(室内機と室外機が同じ列)は2にする
        If isTopOrBottom Then
            Return New List(Of Integer)({0, 2})
        ElseIf outdoorUnitGridBlockPoint.X = masterIndoorUnitGridBlockPoint.X Then
            Return New List(Of Integer)({2})
        ElseIf outdoorUnitGridBlockPoint.X > masterIndoorUnitGridBlockPoint.X Then
            Return New List(Of Integer)({0, 2})
        Else
            Return New List(Of Integer)({0, 2})
        End If
    End Function

#End Region

#Region "其の他"

    ''' <summary>
    ''' Appends lineCount short slanted segments, each 8 long and centred on a point that starts at
    ''' targetPos and moves down 4 per mark. A count of zero or less adds nothing, and lineMarks
    ''' must already be a list.
    ''' </summary>
    Private Sub CreateLineMarkForLC(targetPos As Point, ByRef lineMarks As List(Of List(Of Point)), lineCount As Integer)

        'サイズ(Luの値)
        Dim sz As Integer = 8

        ' Lu幅を1/2にしたもの
        Dim harfLeng As Integer = CType(sz / 2, Integer)

        'マークの座標pt1(start)とpt2(end)
        Dim pt1 As Point
        Dim pt2 As Point

        'マークを描画する角度
        Dim angle As Decimal = 0.1D
        ' The initial 0.1 is overwritten; the marks are tilted 70 degrees, expressed in radians.
        angle = CDec(70 * Math.PI / 180)

        ' HalfLuの長さをもとに座標を移す量を計算
        Dim xx As Decimal = CType(Math.Sin(angle) * harfLeng, Decimal)
        ' For a half-length of 4, this gives xx≈3.76 and yy≈1.37.
        Dim yy As Decimal = CType(Math.Cos(angle) * harfLeng, Decimal)

        Dim x As Integer = 0

        'マーク個数分繰り返し
        For i As Integer = 1 To lineCount
            ' The Decimal coordinates are rounded to whole pixels. Target (100,100) gives pt1
            ' (104,101) and pt2 (96,99) for the first mark.
            pt1 = New Point(targetPos.X + xx, targetPos.Y + yy + x)
            pt2 = New Point(targetPos.X - xx, targetPos.Y - yy + x)

            '座標リストに追加
            Dim markPoints As New List(Of Point)
            markPoints.Add(pt1)
            markPoints.Add(pt2)
            lineMarks.Add(markPoints)

            ' The next mark is drawn 4 units lower.
            x += harfLeng
        Next
    End Sub

#End Region

#End Region

End Class
