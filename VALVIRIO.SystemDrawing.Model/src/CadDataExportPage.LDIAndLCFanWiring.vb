' Adds power-supply wiring to the exported drawing pages and builds the power caption text that
' goes with it. For leak-detector interfaces, it places a circle-and-wave icon next to each unit
' shape and wires the two together. For a large-capacity indoor unit, it draws a breaker, a feed
' line and a caption. For LC fans, it chains pull boxes, a breaker or terminal mark, and
' continuation marks across rows and pages. Every wire is drawn by passing AddPowerSupplyWiring a
' point list plus optional start and end shapes. The class fields it uses are _cadUnitLinkTree,
' _pageRowDic, _textFontName and _ldiPowerSupplyExistFlag.
Option Explicit On

Imports System.Drawing
Imports System.Text
Imports Microsoft.VisualBasic
Imports C1.Win.C1FlexGrid
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports ST.Common.Utility
Imports System
Imports ST.Common

Partial Public Class CadDataExportPage

#Region "Constant"

#End Region

#Region " Fields"

#End Region

#Region " Functions"

    ''' <summary>
    ''' LDI電源線の追加
    ''' </summary>
    ''' <param name="sysShapeDic"></param>
    ''' <param name="sys"></param>
    ''' <remarks></remarks>
    Private Sub AddLDIPowerSupplyWiring(ByVal sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape), ByVal sys As TubingSystem)

        ' Every LDI power line drawn by this method uses the three-wire type.
        Dim wireType As WireTypeKeys = WireTypeKeys.三本

        For Each ldi As LeakDetectorIF In sys.LeakDetectorIFs
            ' An LDI is skipped if it has no node in the link tree, or if its node has no shape in
            ' sysShapeDic.
            If _cadUnitLinkTree.NodeDic.ContainsKey(ldi) Then
                Dim node = _cadUnitLinkTree.NodeDic(ldi)

                'シェイプがあれば
                If sysShapeDic.ContainsKey(node) Then
                    Dim ldiShape As SdoShape = sysShapeDic(node)
                    ' The icon goes on the same page as the LDI shape it powers.
                    Dim page As SdoPage = ldiShape.OwnerCollection.Page

                    ' LDIの左に追加
                    Dim iconPin As SdoPoint = New SdoPoint(ldiShape.Pin)
                    ' The icon centre moves left by half the LDI width plus 30, leaving a gap of
                    ' 30 past its left edge; for example, width 40 moves the pin 50 left.
                    iconPin.X -= (ldiShape.Width / 2.0 + 30.0)

                    '追加
                    Dim ldiPowerShape As SdoShape = AddLDIPowerSupplyIcon(page, iconPin, PowerSourceLayerName)
                    ' The wire is a single straight segment from the LDI centre to the icon
                    ' centre, with both shapes given as its ends.
                    Dim wirePts As New List(Of SdoPoint)
                    wirePts.Add(ldiShape.Pin)
                    wirePts.Add(ldiPowerShape.Pin)
                    AddPowerSupplyWiring(page, wirePts, wireType, ldiShape, ldiPowerShape)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' オプションLDIの電源記号追加
    ''' </summary>
    ''' <param name="ldiShapes"></param>
    ''' <param name="sys"></param>
    ''' <remarks></remarks>
    Private Sub AddOptLDIPowerSupplyWiring(ByVal ldiShapes As Dictionary(Of SdoPage, List(Of SdoShape)), ByVal sys As TubingSystem)

        ' A null or empty dictionary draws nothing.
        If ldiShapes Is Nothing OrElse Not ldiShapes.Any Then
            Return
        End If

        Dim wireType As WireTypeKeys = WireTypeKeys.三本

        For Each page In ldiShapes.Keys
            For Each ldiShape In ldiShapes(page)
                ' The Tag may not be an FsSvOptLDI; such shapes still get an icon and wire but are
                ' not registered anywhere.
                Dim optLDI = TryCast(ldiShape.Tag, FsSvOptLDI)

                Dim iconPin As SdoPoint = New SdoPoint(ldiShape.Pin)
                ' The icon goes to the right (X plus half width plus 30) when the option LDI is on
                ' the upper side or not near an indoor unit. Otherwise, including when the Tag
                ' does not cast, it is offset in Y by minus half height plus 30; for example,
                ' height 20 lowers Y by 40.
                If optLDI IsNot Nothing AndAlso (optLDI.IsUpperSide OrElse optLDI.NearIndoorUnit = False) Then
                    iconPin.X += (ldiShape.Width / 2.0 + 30.0)
                Else
                    iconPin.Y -= (ldiShape.Height / 2.0 + 30.0)
                End If

                '追加
                Dim ldiPowerShape As SdoShape = AddLDIPowerSupplyIcon(page, iconPin, PowerSourceLayerName)

                ' The icon and the wiring shapes are added to OtherShapes, so they stay tied to
                ' this option LDI.
                If optLDI IsNot Nothing Then
                    optLDI.OtherShapes.Add(ldiPowerShape)
                End If

                Dim wirePts As New List(Of SdoPoint)
                wirePts.Add(ldiShape.Pin)
                wirePts.Add(ldiPowerShape.Pin)
                Dim addedShapes = AddPowerSupplyWiring(page, wirePts, wireType, ldiShape, ldiPowerShape)

                If optLDI IsNot Nothing Then
                    optLDI.OtherShapes.AddRange(addedShapes)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' LDI電源記号(FL140+0につなぐ電源)の追加
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="iconPin">記号の中心座標</param>
    ''' <param name="layerName"></param>
    ''' <remarks></remarks>
    Private Function AddLDIPowerSupplyIcon(ByVal page As SdoPage, ByVal iconPin As SdoPoint, ByVal layerName As String) As SdoShape
        'Ø8の円
        Const outR As Integer = 8
        ' The circle is centred on iconPin with outR of 8 as its size argument.
        Dim outCircle As SdoCircleShape = page.Shapes.AddCircle(iconPin, outR, -1)
        InitializeShape(outCircle, layerName)
        ' Refresh is called after InitializeShape so the circle reflects its layer settings before
        ' it is grouped.
        outCircle.Refresh()

        '記号の形に変更
        'ST4120-ビジネスルール要件定義書(電設甲) 2.28　警報盤(FL140+0)につなぐ電源について
        'LDI電源記号の追加
        'Ø8円+波線
        Const wavyLineDist As Integer = 14
        ' The wavy line is drawn across the same centre point with a distance of 14, giving the
        ' circle-plus-wave symbol.
        Dim lShapes As SdoShapeList = AddWavyLineHorizonSub(page, iconPin, layerName, wavyLineDist)

        '記号のGroup化
        Dim gShapes As New SdoShapeList           'グループ化するリスト
        gShapes.Add(outCircle)
        gShapes.AddRange(lShapes)
        ' The group is placed on the layer whose text matches layerName. Callers use the group's
        ' Pin as the wire end point.
        Dim groupShape As SdoShape = page.Shapes.AddGroup(gShapes, page.Layers.ItemOfText(layerName).Key)
        groupShape.Refresh()

        'LDI電源記号が追加されていたらフラグON
        _ldiPowerSupplyExistFlag = True

        ' The flag set just above records that at least one LDI icon was drawn; nothing in this
        ' file resets it.
        Return groupShape
    End Function

    ''' <summary>
    ''' 大容量電源の記載
    ''' </summary>
    ''' <param name="sys"></param>
    ''' <param name="inShape"></param>
    ''' <param name="wireType"></param>
    ''' <param name="powerY"></param>
    ''' <param name="intervalRight"></param>
    ''' <returns>true:配線、ブレーカ記載あり false:なし</returns>
    ''' <remarks></remarks>
    Private Function DrawPowerSupplyWiringLargeCapacity(ByVal sys As TubingSystem, ByVal inShape As SdoShape, ByVal wireType As WireTypeKeys, ByVal powerY As Double, ByVal intervalRight As Integer) As Boolean

        ' With no shape or no Tag, the method returns False and draws nothing.
        If inShape Is Nothing OrElse inShape.Tag Is Nothing Then
            Return False
        End If

        '室内機のマスタがなければ、今の仕様では大容量
        Dim iu As IndoorUnit = TryCast(inShape.Tag, IndoorUnit)
        ' Only an IndoorUnit whose master division type is FS06YA continues; every other case
        ' returns False without drawing.
        If iu Is Nothing OrElse iu.MasterDivision Is Nothing OrElse iu.MasterDivision.TypeEnum <> 六分岐出目金具.FS06YA Then
            Return False
        End If

        Dim page As SdoPage = inShape.OwnerCollection.Page

        'ブレーカ
        Dim brakerShape As SdoShape = AddBrakerShape(page, New SdoPoint(inShape.Pin.X - 90, powerY), True)
        ' The breaker sits 90 left of the unit pin on the powerY row. The feed runs from
        ' intervalRight left of the breaker to it; for example, a unit at X 500 with intervalRight
        ' 63 puts the breaker at 410 and the feed start at 347.
        Dim pts As New List(Of SdoPoint)
        pts.Add(New SdoPoint(brakerShape.Pin.X - intervalRight, powerY))
        pts.Add(brakerShape.Pin)
        AddPowerSupplyWiring(page, pts, wireType, Nothing, brakerShape)

        '室内機の上部に配線
        pts.Clear()
        ' The unit wire rises from 5 right of the unit pin to powerY, then runs left to X minus
        ' 75. For a unit at 500 that is 505 to 425, ending 15 short of a breaker at 410.
        pts.Add(New SdoPoint(inShape.Pin.X + 5, inShape.Pin.Y))
        pts.Add(New SdoPoint(inShape.Pin.X + 5, powerY))
        pts.Add(New SdoPoint(inShape.Pin.X - 75, powerY))
        AddPowerSupplyWiring(page, pts, wireType, inShape, brakerShape)

        '電源表記のテキストボックス追加と表示位置の設定
        Dim ElectricCaption As String = getElectricCaption(iu, sys)
        Dim elec As SdoTextShape = page.Shapes.AddText(0, 0, ElectricCaption, -1)
        InitializeShape(elec, PowerSourceLayerName)
        elec.PinType = SdoShapePinTypes.LeftBottom
        elec.TextFontName = _textFontName
        elec.TextFontHeight = 15
        elec.Refresh()
        ' The first Refresh gives the text its real height. The pin is then set with the
        ' bottom-left corner at the breaker X, so the caption sits just above the powerY row,
        ' lowered by 6.
        elec.Pin = New SdoPoint(brakerShape.Pin.X, powerY - elec.Height + 6)
        elec.Refresh()

        ' True tells the caller that a breaker and wiring were drawn for this unit.
        Return True
    End Function

    ''' <summary>
    ''' LC送風機への動力配線追加
    ''' </summary>
    ''' <param name="sysShapeDic"></param>
    ''' <param name="sys"></param>
    ''' <remarks></remarks>
    Private Sub AddPowerSupplyWiringLCfan(ByVal sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape), ByVal sys As TubingSystem)
        Dim masterIu As IndoorUnit = Nothing
        ' powerX is the fixed column for every breaker or terminal mark. intervalRight is used
        ' both as a Y threshold and as a spacing value.
        Const powerX As Integer = 367
        Const intervalRight As Integer = 63

        '★室内機とプルボックスの位置設定
        Dim firstY As Double = 0
        Dim secondY As Double = 0
        ' firstY, secondY and masterIu are passed in and read afterwards as the row heights and
        ' master unit. The result maps each page to the unit shapes to be wired.
        Dim firstPullBoxes = GetPullBoxLists(sys, sysShapeDic, intervalRight, firstY, secondY, masterIu, False, 0)
        If firstPullBoxes.Count <= 0 Then
            Return
        End If

        Dim cycle As CycleKeys = sys.Document.Properties.Cycle

        Dim pagesLC As New Dictionary(Of SdoPage, List(Of SdoShape))
        For Each lcPage As SdoPage In firstPullBoxes.Keys
            ' A shape is kept only when its Tag is an IndoorUnit whose master fan power text for
            ' the current cycle is non-empty. Each ?. step yields Nothing on a null, and
            ' IsNullOrEmpty treats that as empty.
            Dim lcShapes = firstPullBoxes(lcPage).Where(Function(s) Not String.IsNullOrEmpty(TryCast(s.Tag, IndoorUnit)?.Master(False)?.FanPowerText(cycle)))
            If lcShapes.Any Then
                pagesLC.Add(lcPage, lcShapes.ToList)
            End If
        Next
        If Not pagesLC.Any Then
            Return
        End If

        ' Only pages that have LC shapes are overwritten with the filtered list; any other page
        ' keeps its original list.
        For Each pageLC In pagesLC
            firstPullBoxes(pageLC.Key) = pageLC.Value
        Next

        Dim wireType As WireTypeKeys = WireTypeKeys.none
        ' Two wires are used when the master does not use the neutral point; otherwise, including
        ' when masterIu is Nothing, three wires are used.
        If masterIu IsNot Nothing AndAlso masterIu.Master(False).NonuseNewtralPoint Then
            wireType = WireTypeKeys.二本
        Else
            wireType = WireTypeKeys.三本
        End If

        'はじめにブレーカを送風機のシェイプにあわせる
        Dim first As Boolean = True
        Dim i As Integer = 0
        ' i is the index of the current page within firstPullBoxes.
        For Each brakerPage As SdoPage In firstPullBoxes.Keys

            '各段の一番右の座標
            Dim lastPoint As New SdoPoint(0, 0)
            '各段のシェイプリスト
            Dim pointPullBoxs As New Dictionary(Of Decimal, List(Of SdoShape))

            ' row counts shapes on this page, not drawing rows.
            Dim row As Integer = 0
            For Each shape In firstPullBoxes(brakerPage)

                Dim topY As Double = firstY
                ' With a second row, a shape whose Y is below the midpoint minus intervalRight is
                ' wired to secondY. For example, with firstY 600 and secondY 300 the threshold is
                ' 387, so Y 350 uses 300 and Y 400 uses 600.
                If secondY > 0 AndAlso shape.Pin.Y < ((firstY + secondY) / 2 - intervalRight) Then
                    topY = secondY
                End If
                ' The pull box is normally 20 left of the shape. For LC systems it is 5 left for
                ' the first shape on a page and 25 left for later ones.
                Dim pullBoxX As Double = shape.Pin.X - 20
                If sys.IsLC Then
                    ' LC対応
                    pullBoxX = shape.Pin.X - 5
                    If row > 0 Then      ' B:各段の2番目以降の送風機に対して、追加
                        pullBoxX -= 20
                    End If
                End If

                brakerPage = shape.OwnerCollection.Page
                If Not pointPullBoxs.ContainsKey(topY) Then
                    pointPullBoxs.Add(topY, New List(Of SdoShape))
                End If

                Dim pullBox As SdoShape = Nothing
                ' The very last shape of the last page gets no pull box. Its position is kept in
                ' lastPoint, so the row chain ends at that drop point instead.
                If i = firstPullBoxes.Count - 1 AndAlso row = firstPullBoxes(brakerPage).Count - 1 Then
                    lastPoint = New SdoPoint(pullBoxX, topY)
                Else
                    pullBox = AddPulBox(brakerPage, New SdoPoint(pullBoxX, topY), PowerSourceLayerName)
                    pointPullBoxs(topY).Add(pullBox)
                End If

                Dim pts = New List(Of SdoPoint)
                pts.Add(New SdoPoint(pullBoxX, topY))
                pts.Add(New SdoPoint(pullBoxX, shape.Pin.Y))
                ' A vertical drop from the row height down to the shape, with no wire-type mark.
                ' The start shape is Nothing for the last shape.
                AddPowerSupplyWiring(brakerPage, pts, WireTypeKeys.none, pullBox, shape)

                row += 1

            Next

            ' cou counts the rows already processed on this page.
            Dim cou As Integer = 0
            '各段のブレーカを接続
            For Each pointPullBox In pointPullBoxs.Keys
                Dim breakerShape As SdoShape = Nothing
                Dim lastPullBoxpoint = New SdoPoint(0, 0)
                Dim pts As List(Of SdoPoint)
                If first Then
                    'ブレーカ
                    breakerShape = AddBrakerShape(brakerPage, New SdoPoint(powerX, pointPullBox), True)

                    pts = New List(Of SdoPoint)
                    pts.Add(New SdoPoint(breakerShape.Pin.X - 76, pointPullBox))
                    pts.Add(breakerShape.Pin)
                    AddPowerSupplyWiring(brakerPage, pts, wireType, Nothing, breakerShape)
                Else
                    '動力端子台
                    breakerShape = AddWavyLine(brakerPage, New SdoPoint(powerX, pointPullBox), False, PowerSourceLayerName)
                    ' On a page after the first, the first row's terminal mark gets a continuation
                    ' label formatted with the page index i.
                    If i <> 0 AndAlso cou = 0 Then
                        Dim elecText As SdoTextShape = brakerPage.Shapes.AddText(breakerShape.Pin.X, breakerShape.Pin.Y, System.String.Format(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0016"), i.ToString), -1)
                        InitializeShape(elecText, PowerSourceLayerName)
                        elecText.PinType = SdoShapePinTypes.LeftBottom
                        elecText.TextFontName = _textFontName
                        elecText.TextFontHeight = 15
                        elecText.Refresh()
                        ' The label is shifted left by its width minus 20, so it ends near the
                        ' terminal mark.
                        elecText.Pin = New SdoPoint(elecText.Pin.X - elecText.Width + 20, elecText.Pin.Y)
                        elecText.Refresh()
                    End If
                End If

                Dim bPullBox As SdoShape = breakerShape

                ' The pull boxes are chained in the order they were added, each wired from the
                ' previous one, starting at the breaker or terminal mark.
                For Each shape In pointPullBoxs(pointPullBox)

                    pts = New List(Of SdoPoint)
                    pts.Add(bPullBox.Pin)
                    pts.Add(shape.Pin)
                    AddPowerSupplyWiring(brakerPage, pts, wireType, bPullBox, shape)

                    bPullBox = shape

                Next

                ' Only the last page's row that holds the final shape's height gets this segment.
                ' It ends at a point with no shape, and a lastPoint left at 0,0 skips it.
                If Not lastPoint.IsZero AndAlso lastPoint.Y = pointPullBox Then
                    pts = New List(Of SdoPoint)
                    pts.Add(bPullBox.Pin)
                    pts.Add(lastPoint)
                    AddPowerSupplyWiring(brakerPage, pts, wireType, bPullBox, Nothing)
                End If

                If Not (i = firstPullBoxes.Count - 1 AndAlso cou = pointPullBoxs.Count - 1) Then
                    Dim shape As SdoShape = AddWavyLine(brakerPage, New SdoPoint(bPullBox.Pin.X + 76, bPullBox.Pin.Y), True, PowerSourceLayerName)
                    pts = New List(Of SdoPoint)
                    pts.Add(bPullBox.Pin)
                    pts.Add(New SdoPoint(bPullBox.Pin.X + 76, bPullBox.Pin.Y))
                    AddPowerSupplyWiring(brakerPage, pts, wireType, bPullBox, shape)
                    ' For a non-first row on a page that is not the last, the label gives a
                    ' one-based page number. The next page's index in firstPullBoxes is found,
                    ' then its position in _pageRowDic plus 1; for example, position 2 gives 3.
                    If i <> firstPullBoxes.Count - 1 AndAlso cou <> 0 Then
                        Dim pagekey As Integer = firstPullBoxes.Keys.ToList.IndexOf(brakerPage)  '配線が終わるページ
                        Dim brakerPagenext As SdoPage = firstPullBoxes.Keys.ElementAt(pagekey + 1)   '配線が続くページ
                        Dim pagekeys As Integer = _pageRowDic.Keys.ToList.IndexOf(brakerPagenext)
                        Dim elecText As SdoTextShape = brakerPage.Shapes.AddText(shape.Pin.X, shape.Pin.Y, System.String.Format(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0015"), (pagekeys + 1).ToString), -1)
                        InitializeShape(elecText, PowerSourceLayerName)
                        elecText.PinType = SdoShapePinTypes.LeftBottom
                        elecText.TextFontName = _textFontName
                        elecText.TextFontHeight = 15
                        elecText.Refresh()
                        elecText.Pin = New SdoPoint(elecText.Pin.X + elecText.Width - 20, elecText.Pin.Y)
                        elecText.Refresh()
                    End If
                End If

                '電源表記のテキストボックス追加と表示位置の設定
                Dim ElectricCaption As String = masterIu.Master(False).FanPowerText(sys.Document.Properties.Cycle)
                If ElectricCaption.Length > 0 Then
                    Dim elec As SdoTextShape = brakerPage.Shapes.AddText(0, 0, ElectricCaption, -1)
                    InitializeShape(elec, PowerSourceLayerName)
                    elec.PinType = SdoShapePinTypes.LeftBottom
                    elec.TextFontName = _textFontName
                    elec.TextFontHeight = 15
                    elec.Refresh()
                    elec.Pin = New SdoPoint(breakerShape.Pin.X + 20, pointPullBox - elec.Height)
                    elec.Refresh()
                End If

                'プルボックスが存在した場合は２回目以降
                cou = cou + 1
                first = False
            Next

            i += 1
        Next


    End Sub

    ''' <summary>
    ''' 室外機の電源行を取得する
    ''' </summary>
    ''' <param name="ouMaster">室外機の機種情報</param>
    ''' <remarks></remarks>
    Private Function getOutdoorSupplyText(ByVal ouMaster As FixedOutdoorUnit, ByVal sys As TubingSystem) As String
        Dim OutdoorSupplyText As String = ""
        ' The outdoor caption is always returned. A second MCA/MOCP line is appended only when
        ' display is enabled and either value is nonzero; for example, MCA 12.5 with MOCP 0 still
        ' adds the line, with ampereUnit after each value.
        OutdoorSupplyText = ouMaster.ErectricalCaptionOU
        If sys.ShowMcaMocp Then
            Dim MCA As Decimal = ouMaster.MCA
            Dim MOCAP As Decimal = ouMaster.MOCAP
            If MCA <> Decimal.Zero OrElse MOCAP <> Decimal.Zero Then

                OutdoorSupplyText &= System.Environment.NewLine
                OutdoorSupplyText &= String.Format(mcaMocpTextFormat, MCA.ToString() & ampereUnit, MOCAP.ToString() & ampereUnit)
            End If
        End If

        Return OutdoorSupplyText

    End Function

    ''' <summary>
    ''' テキストに室内機MCA/MOCP行を追加し、MCA/MOCPを持つShapeの有無を返す
    ''' </summary>
    ''' <param name="iuShapes">室内機シェイプ配列</param>
    ''' <param name="sys">配管系統</param>
    ''' <param name="text">対象テキストのRef</param>
    ''' <returns>MCA/MOCPを持つ室内機シェイプの有無True:あり False:なし</returns>
    ''' <remarks></remarks>
    Private Function addIuMcaMocpText(ByVal iuShapes As List(Of SdoShape), ByVal sys As TubingSystem, ByRef text As String) As Boolean

        ' MCA・MOCP表示をも利用に設定されていない場合
        If sys.ShowMcaMocp = False Then
            ' When display is off, the method returns False and leaves text untouched.
            Return False
        End If

        Dim Mca As Decimal = 0D
        Dim Mocp As Decimal = 0D
        ' MCA is summed and MOCP takes the maximum over all shapes; for example, MCA 1.2 and 0.8
        ' with MOCP 15 and 20 give 2.0 and 20.
        For Each ShapeIu In iuShapes

            ' The system name picks which Tag type to read. A shape whose Tag does not cast to
            ' that type adds nothing.
            Select Case sys.SystemName

                Case "Ventilators"

                    Dim v As FixedVentilator = TryCast(ShapeIu.Tag, Ventilator)?.Master
                    If v Is Nothing Then
                        Continue For
                    End If

                    Mca += v.GetMCAValue(sys.Document.Properties.Cycle)
                    Mocp = Math.Max(Mocp, v.GetMOCPValue(sys.Document.Properties.Cycle))

                Case "ERV"
                    Dim v As FixedERVKit = TryCast(ShapeIu.Tag, ERVKit)?.Master
                    If v Is Nothing Then
                        Continue For
                    End If

                    Mca += v.GetMCAValue(sys.Document.Properties.Cycle)
                    Mocp = Math.Max(Mocp, v.GetMOCPValue(sys.Document.Properties.Cycle))

                Case Else
                    Dim m As FixedIndoorUnit = TryCast(ShapeIu.Tag, IndoorUnit)?.Master(False)
                    If m IsNot Nothing Then
                        Mca += m.GetMCAValue(sys.Document.Properties.Cycle)
                        Mocp = Math.Max(Mocp, m.GetMOCPValue(sys.Document.Properties.Cycle))
                    End If
            End Select
        Next

        ' （室内機）MCA/MOCP=#.#/#.#
        If Mca = Decimal.Zero AndAlso Mocp = Decimal.Zero Then
            ' When both totals are zero, the method returns False and leaves text unchanged.
            Return False
        End If

        ' The totals are appended as a new line of the caller's text through the ByRef parameter.
        text &= System.Environment.NewLine
        text &= String.Format(mcaMocpTextFormat, Mca.ToString() & ampereUnit, Mocp.ToString & ampereUnit)

        Return True
    End Function

    ''' <summary>
    ''' テキストに室内機MCA/MOCP行を追加し、MCA/MOCPを持つShapeの有無を返す
    ''' </summary>
    ''' <param name="inDoorUnitsList">室内機シェイプの配列</param>
    ''' <param name="sys">配管系統</param>
    ''' <param name="text">対象テキストのRef</param>
    ''' <returns>MCA/MOCPを持つ室内機シェイプの有無True:あり False:なし</returns>
    ''' <remarks></remarks>
    Private Function addIuMcaMocpText(ByVal inDoorUnitsList As Dictionary(Of SdoPage, List(Of SdoShape)), ByVal sys As TubingSystem, ByRef text As String) As Boolean

        ' Shapes from every page are flattened in dictionary order and summed as one set by the
        ' list overload.
        Dim shapes = New List(Of SdoShape)
        For Each s In inDoorUnitsList.Values
            shapes.AddRange(s)
        Next

        Return (addIuMcaMocpText(shapes, sys, text))

    End Function

    ''' <summary>
    ''' 大容量用電源表記の取得処理
    ''' </summary>
    ''' <param name="iu"></param>
    ''' <param name="sys"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getElectricCaption(ByVal iu As IndoorUnit, ByVal sys As TubingSystem) As String
        Dim ElectricCaptionRtn As String = String.Empty
        Dim FixedIUProperty As FixedIndoorUnitProperty2 = Nothing
        If iu IsNot Nothing Then
            ' The first property record whose IndoorUnitKey equals the unit's master key is used.
            FixedIUProperty = (From indoor In FixedDatas.IndoorUnitProperties2
                           Where indoor.IndoorUnitKey = iu.Master.Key).FirstOrDefault
        End If
        ' A non-empty PowerSupply on that record takes priority over any outdoor-unit caption.
        If FixedIUProperty IsNot Nothing AndAlso FixedIUProperty.PowerSupply IsNot Nothing AndAlso FixedIUProperty.PowerSupply <> "" Then
            ElectricCaptionRtn = FixedIUProperty.PowerSupply
        Else
            Dim oulist = From item In sys.OutdoorUnits
                        Where item.Shape IsNot Nothing
            ' For ventilator or ERV systems, the outdoor units come from the first other system in
            ' the same owner collection, still limited to units with a shape.
            If sys.Text = "Ventilators" OrElse sys.Text = "ERV" Then  '換気系統:Ventilator系統の場合
                Dim oulst = From TubingSys In sys.OwnerCollection
                             Where TubingSys.SystemName <> "Ventilators" AndAlso TubingSys.SystemName <> "ERV"
                oulist = From itemOU In oulst.First.OutdoorUnits
                        Where itemOU.Shape IsNot Nothing
            End If

            ' 大容量対応開始
            If sys.isLargePAC Then
                ' For a large PAC system, the System1 unit list replaces the outdoor list, without
                ' the shape filter.
                oulist = sys.LargePACUnits.Item(GlobalModule.LargePACSysPos.System1).Units
            End If
            ' 大容量対応終了
            If oulist.Any Then
                ' The first unit's indoor-side caption is used; with no units the result stays
                ' empty.
                ElectricCaptionRtn = oulist.First.Master.ErectricalCaptionIU
            End If

        End If

        Return ElectricCaptionRtn
    End Function

    ''' <summary>
    ''' 波線追加
    ''' ・左端から右に向かってスタート
    ''' ・指定位置は左端から1/2の位置となる
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="centerPt"></param>
    ''' <param name="layerKey"></param>
    ''' <remarks></remarks>
    Private Function AddWavyLine(ByVal page As SdoPage, ByVal centerPt As SdoPoint, ByVal isFromLeft As Boolean, ByVal layerKey As String) As SdoShape

        ' The symbol is two half waves. The first is at centerPt, and the second is offset 5 to
        ' the right or left by isFromLeft, so the two join into one mark.
        Dim lShapes As New SdoShapeList           'グループ化するリスト

        '前半
        lShapes.AddRange(AddWavyLine(page, centerPt, layerKey))

        '後半
        If isFromLeft Then
            lShapes.AddRange(AddWavyLine(page, New SdoPoint(centerPt.X + 5, centerPt.Y), layerKey))
        Else
            lShapes.AddRange(AddWavyLine(page, New SdoPoint(centerPt.X - 5, centerPt.Y), layerKey))
        End If

        '記号のGroup化
        Return page.Shapes.AddGroup(lShapes, -1)
    End Function


#End Region

End Class
