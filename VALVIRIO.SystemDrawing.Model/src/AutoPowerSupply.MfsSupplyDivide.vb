' Draws a distribution-board symbol next to an MFS shape and labels it with a supply voltage. The
' symbol is a white-filled rectangle offset from the shape's pin, a lead line back to the shape, a
' stub on the right, and a row of short slashes across that stub. The voltage text is chosen in
' priority order: the indoor unit's fixed PowerSupply setting, then the ventilator or ERV division
' code for the document's cycle, then the first drawn outdoor unit's ErectricalCaptionIU. Every
' shape is added to _ts.SdoPage on the given layer, and lineWidth is shared with the rest of the
' class.
Option Strict Off
Option Explicit On

Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing.ConvOptions

Partial Public Class AutoPowerSupply
    Inherits AutoWiring

    ''' <summary>
    ''' 分配盤の描画
    ''' </summary>
    ''' <param name="floorkey"></param>
    ''' <param name="layer">描画いするレイヤー</param>
    ''' <param name="mfsShape"></param>
    ''' <param name="lineColor">線色</param>
    ''' <param name="drawMode">描画タイプ</param>
    ''' <remarks></remarks>
    Public Sub drawMFSSupplyDivide(
        ByVal floorkey As Integer,
        ByVal layer As GlobalModule.ReservedLayerKeys,
        ByVal mfsShape As SdoShape,
        ByVal lineColor As System.Drawing.Color,
        ByVal drawMode As Integer,
        Optional indoorShape As SdoShape = Nothing)

        ' The symbol is anchored on the pin, so moving the pin moves the whole drawing.
        Dim mfsStartPoint As Point = mfsShape.Pin.ToPoint()

        Dim p0 As Point = mfsStartPoint
        p0.X += 100
        p0.Y -= 10
        Dim w As Double = 20.0R

        ' The rectangle is 40 wide (w = 20 on each side) and 10 high, centred on p0, which sits
        ' 100 to the right of the pin and 10 lower in Y.
        Dim guidRect As SdoRectangleShape = _ts.SdoPage.Shapes.AddRectangle(p0.X - w, p0.Y + 5, p0.X + w, p0.Y - 5, layer.GetHashCode)
        guidRect.FillDraw = True
        guidRect.LineColor = lineColor
        guidRect.FillColor = Color.White
        guidRect.LineWidth = lineWidth
        guidRect.LinePrintWidth.Items.Clear()
        guidRect.Refresh()
        '描画
        Dim line As SdoPolylineShape

        '-------------------------------------------
        line = _ts.SdoPage.Shapes.AddPolyline(layer.GetHashCode)
        ' The lead line runs from the rectangle's left edge 30 further left, then to the MFS
        ' shape's right side (pin X plus half its width) at the pin's Y.
        line.Vertexes.Add(p0.X - w, p0.Y)
        line.Vertexes.Add(p0.X - w - 30, p0.Y)
        line.Vertexes.Add(mfsStartPoint.X + mfsShape.Width / 2, mfsStartPoint.Y)
        line.LineColor = lineColor
        line.LineWidth = lineWidth
        line.LinePrintWidth.Items.Clear()
        line.LineStyle = Drawing2D.DashStyle.Solid
        line.Refresh()

        line = _ts.SdoPage.Shapes.AddPolyline(layer.GetHashCode)
        ' The right stub is 40 long, running from p0.X + w to p0.X + w + 40.
        line.Vertexes.Add(p0.X + w, p0.Y)
        line.Vertexes.Add(p0.X + w + 40, p0.Y)
        line.LineColor = lineColor
        line.LineWidth = lineWidth
        line.LinePrintWidth.Items.Clear()
        line.LineStyle = Drawing2D.DashStyle.Solid
        line.Refresh()

        '-------------------------------------------
        Dim drawStartPoint As Point = p0
        ' The slashes start 20 past the rectangle's right edge, which is the midpoint of the right
        ' stub.
        drawStartPoint.X += (w + 20)
        Dim delta As Double = Math.PI / 4
        Dim size As Integer = 4
        ' With delta = π/4 and size = 4, deltaX and deltaY are both about 2.83, so each slash is a
        ' 45° stroke of length 8.
        Dim deltaX As Double = Math.Sin(delta) * size
        Dim deltaY As Double = Math.Cos(delta) * size
        Dim voltageText As String = String.Empty
        '/*設定値があればそれを優先*/

        Dim indoor As IndoorUnit = If(indoorShape IsNot Nothing, TryCast(indoorShape.Tag, IndoorUnit), Nothing)

        ' fp2 stays Nothing when there is no indoor unit or no fixed property matches its master
        ' key.
        Dim fp2 As FixedIndoorUnitProperty2 = If(indoor IsNot Nothing, FixedDatas.IndoorUnitProperties2.FirstOrDefault(Function(item) item.IndoorUnitKey = indoor.Master(False).Key), Nothing)

        ' A non-empty fixed PowerSupply value overrides every automatic lookup below.
        If fp2 IsNot Nothing AndAlso fp2.PowerSupply IsNot Nothing AndAlso fp2.PowerSupply <> "" Then
            voltageText = fp2.PowerSupply
        Else
            '室内機の設定の内部電力がない場合は自動のはず。
            Dim cycleKey As CycleKeys = _ts.Document.Properties.Cycle
            Dim divsion As Object = Nothing
            Dim code As String = ""
            ' Only the "Ventilators" and "ERV" systems can yield a division code; any other system
            ' leaves code empty.
            Select Case _ts.SystemName
                Case "Ventilators"
                    divsion = If(indoorShape IsNot Nothing, TryCast(indoorShape.Tag, Ventilator), Nothing)
                    If divsion IsNot Nothing Then
                        divsion = CType(divsion, Ventilator).MasterDivision
                        code = CType(divsion, FixedVentilatorDivision)(cycleKey)
                    End If
                Case "ERV"
                    divsion = If(indoorShape IsNot Nothing, TryCast(indoorShape.Tag, ERVKit), Nothing)
                    If divsion IsNot Nothing Then
                        divsion = CType(divsion, ERVKit).MasterDivision
                        code = CType(divsion, FixedERVKitDivision)(cycleKey)
                    End If
            End Select

            If code = "" Then
                '室内機が接続されている系統で電源を取得する。（表示する。）
                Dim outdoor As IEnumerable(Of OutdoorUnit) = From item In _ts.OutdoorUnits Where item.Shape IsNot Nothing

                ' When isDrawSystem is False, the first sibling system that is neither Ventilators
                ' nor ERV supplies the outdoor units; First throws if no such system exists.
                If isDrawSystem = False Then
                    '機器表の接続系統では見つからなかった。
                    '室内機全体の情報を取得している。
                    outdoor = _ts.OwnerCollection.Where(Function(ts) ts.SystemName <> "Ventilators" AndAlso ts.SystemName <> "ERV").First().OutdoorUnits.Where(Function(item) item.Shape IsNot Nothing)
                End If


                ' If no outdoor unit has a shape, voltageText stays empty and no caption is drawn.
                If outdoor.Any Then voltageText = outdoor.First.Master.ErectricalCaptionIU
            Else
                voltageText = code
            End If


        End If
        '-------------------------------------------
        If drawMode >= 1 Then '追加
            '-------------------------------------------

            Dim jdx As Integer = 4
            ' An unused neutral point removes one slash: five become four in this mode.
            If indoor IsNot Nothing AndAlso indoor.Master(False).NonuseNewtralPoint Then
                jdx -= 1
            End If

            ' The loop runs 0 to jdx, so it draws 5 slashes, or 4 without a neutral point. Each
            ' slash is 4 further left, so five slashes end at p0.X + w + 4, still on the stub.
            For lpx As Integer = 0 To jdx
                line = _ts.SdoPage.Shapes.AddPolyline(layer.GetHashCode)
                line.Vertexes.Add(drawStartPoint.X + deltaX, drawStartPoint.Y + deltaY)
                line.Vertexes.Add(drawStartPoint.X - deltaX, drawStartPoint.Y - deltaY)
                line.LineColor = lineColor
                line.LineWidth = lineWidth
                line.LinePrintWidth.Items.Clear()
                line.LineStyle = Drawing2D.DashStyle.Solid
                line.Refresh()
                drawStartPoint.X -= 4
            Next
        Else
            Dim ilen = 2
            ' In this mode there are 3 slashes (0 to 2), or 2 when the neutral point is unused.
            If indoor IsNot Nothing AndAlso indoor.Master(False).NonuseNewtralPoint Then
                ilen -= 1
            End If
            '-------------------------------------------
            For lpx As Integer = 0 To ilen
                line = _ts.SdoPage.Shapes.AddPolyline(layer.GetHashCode)
                line.Vertexes.Add(drawStartPoint.X + deltaX, drawStartPoint.Y + deltaY)
                line.Vertexes.Add(drawStartPoint.X - deltaX, drawStartPoint.Y - deltaY)
                line.LineColor = lineColor
                line.LineWidth = lineWidth
                line.LinePrintWidth.Items.Clear()
                line.LineStyle = Drawing2D.DashStyle.Solid
                line.Refresh()
                drawStartPoint.X -= 4
            Next
        End If
        '室内小分電源
        If Not String.IsNullOrEmpty(voltageText) Then
            ' The caption is centred on p0.X, with its Y shifted by MoveMFSOffsetX.
            Me.drawWiringText(p0.X, p0.Y + MoveMFSOffsetX, voltageText, layer, lineColor, SdoShapePinTypes.CenterMiddle, False)
        End If

    End Sub

End Class
