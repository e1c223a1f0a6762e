' Builds the shapes for T branches, indoor units, leak detector interfaces and the small lettered
' accessory icons on an exported drawing page. Unit bodies come from DXF files through
' AddDxfFileShape. Each icon is a circle of radius 5 with a centred one-letter text, and a unit's
' icons are grouped on the accessory icon layer. The icon methods look up the unit's already-drawn
' shape in _sysShapeDic, so a unit must be drawn and registered there before its icons are added.
' Icons run left to right at a 12-unit pitch, which is two radii plus a 2-unit gap.
Option Strict On
Option Explicit On
Imports Belnedex.DrawingObjects
Imports ST.Common

Partial Public Class CadDataExportDrawingPage

#Region "定数"

#End Region

#Region "変数"

#End Region

#Region "Tブランチの作成"

    ''' <summary>
    ''' Creates the outline at its own origin and then places it by setting Pin, so the caller's pin
    ''' alone decides where the branch lands.
    ''' </summary>
    Private Function AddTBranch(page As SdoPage, br As Branch, size As SdoSize, pin As SdoPoint) As SdoShape
        Dim defBr = br.Master
        Dim shp = CreateTBranch(page, size)
        shp.Pin = pin
        shp.Refresh()
        Return shp
    End Function

    ''' <summary>
    ''' Draws a closed outline on a quarter grid of the given size. For 40x20, w=10 and h=5, giving
    ''' (0,0),(0,15),(10,15),(10,20),(30,20),(30,15),(40,15),(40,0): a full-width bar over three
    ''' quarters of the height, with a half-width stem centred in the last quarter.
    ''' </summary>
    Private Shared Function CreateTBranch(page As SdoPage, size As SdoSize) As SdoShape
        Dim shp = CType(page.Shapes.AddRightAnglePolylineShape(-1), SdoShape)
        InitializeShape(shp, BranchLayerName)
        Dim w = size.Width / 4
        Dim h = size.Height / 4
        shp.Vertexes.Add(New SdoPoint(0, 0))
        shp.Vertexes.Add(New SdoPoint(0, h * 3))
        shp.Vertexes.Add(New SdoPoint(w, h * 3))
        shp.Vertexes.Add(New SdoPoint(w, size.Height))
        shp.Vertexes.Add(New SdoPoint(w * 3, size.Height))
        shp.Vertexes.Add(New SdoPoint(w * 3, h * 3))
        shp.Vertexes.Add(New SdoPoint(size.Width, h * 3))
        shp.Vertexes.Add(New SdoPoint(size.Width, 0))
        ' Closing the polyline joins the last vertex back to (0,0), so the eighth edge is never
        ' added as a vertex.
        shp.Closed = True
        shp.Refresh()
        Return shp
    End Function
#End Region

#Region "室内機(指定された機器以外)の作成"
    ''' <summary>
    ''' 指定された機器に属さない室内機を作成します。
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="ts"></param>
    ''' <param name="iu"></param>
    Private Function AddIndoorUnit(page As SdoPage, ts As TubingSystem, iu As IndoorUnit, Optional xOffset As Double = 0, Optional yOffset As Double = 0) As SdoShape
        Dim shapeList As New SdoShapeList
        Dim showTopView = ts.Document.Properties.ShowTopView
        ' The system-view CAD name is the default, and the floor name replaces it when the
        ' document shows the top view.
        Dim cadName = iu.Master(False).CadNameSys
        If showTopView Then cadName = iu.Master(False).CadNameFloor
        ' When the unit's own master gives an empty name, the division master is tried with the
        ' same top-view rule. If there is no division, the empty name is passed on.
        If cadName.Length = 0 AndAlso iu.MasterDivision IsNot Nothing Then
            cadName = iu.MasterDivision.CadNameSys
            If showTopView Then cadName = iu.MasterDivision.CadNameFloor
        End If
        Dim shape1 = AddDxfFileShape(page, iu.Shape, cadName, IndoorUnitLayerName, xOffset, yOffset)
        Return CType(shape1, SdoShape)
    End Function
#End Region

#Region "室外機のアクセサリアイコン(遮断弁,漏洩検知器)の作成"

    Private Function AddOuAccresoryIcon(page As SdoPage, ou As OutdoorUnit) As SdoShape
        ' Returns Nothing when the outdoor unit has no registered shape, and also when it has no
        ' leak detector, because then no icon is added.
        If Not _sysShapeDic.ContainsKey(ou) Then Return Nothing
        Dim firstShape As SdoShape = Nothing
        Dim layerName = AccessoryIconLayerName

        Dim shapeList As New SdoShapeList
        Dim outdoorUnitShape = CType(_sysShapeDic(ou), SdoShape)
        Dim cr = 5.0
        ' Example: pin (100,50), width 40, height 20 gives beginY=60 and iconX=80, so
        ' iconPin=(73,50). The circle centre sits 7 units outside the left edge and 10 units
        ' inside the top edge in Y.
        Dim beginY = outdoorUnitShape.Pin.Y + outdoorUnitShape.Height / 2
        Dim iconX = outdoorUnitShape.Pin.X - outdoorUnitShape.Width / 2
        Dim iconPin = New SdoPoint(iconX - cr - 2, beginY - cr * 2)
        '漏洩検知器
        If ou.HasLeakDetector Then
            Dim circle = page.Shapes.AddCircle(iconPin, cr,
                                    page.Layers.ItemOfText(layerName).Key)
            InitializeShape(circle, layerName)
            circle.PinType = SdoShapePinTypes.CenterMiddle
            Dim txtShape = page.Shapes.AddText(iconPin, "L", page.Layers.ItemOfText(layerName).Key)
            txtShape.TextFontHeight = 10
            InitializeShape(txtShape, layerName)
            txtShape.PinType = SdoShapePinTypes.CenterMiddle
            circle.Refresh()
            txtShape.Refresh()
            shapeList.Add(circle)
            shapeList.Add(txtShape)
        End If
        ' The group is pinned at CenterMiddle on iconPin, so its centre lands on the circle centre
        ' the parts were drawn around.
        If shapeList.Any Then
            firstShape = page.Shapes.AddGroup(shapeList, page.Layers.ItemOfText(layerName).Key)
            firstShape.PinType = SdoShapePinTypes.CenterMiddle
            firstShape.Pin = iconPin
            firstShape.Refresh()
        End If
        Return firstShape
    End Function

#End Region

#Region "室内機のアクセサリアイコン(漏洩検知器インターフェース,漏洩検知器,遮断バルブ)の作成"

    Private Function AddLeakDetectorIF(page As SdoPage, ts As TubingSystem, ldif As LeakDetectorIF, Optional xOffset As Double = 0, Optional yOffset As Double = 0) As SdoShape
        Dim shapeList As New SdoShapeList
        ' Only the master's system CAD name is used, with no top-view switch or fallback. The
        ' shape goes on the indoor unit layer.
        Dim cadName = ldif.Master.CadNameSys
        Dim shape1 = AddDxfFileShape(page, ldif.Shape, cadName, IndoorUnitLayerName, xOffset, yOffset)
        Return CType(shape1, SdoShape)
    End Function

    Private Function AddLdIFAccresoryIcon(page As SdoPage, ldif As LeakDetectorIF) As SdoShape
        Dim ret As SdoShape = Nothing
        Dim layerName = AccessoryIconLayerName
        Dim shapeList As New SdoShapeList
        ' Unlike AddOuAccresoryIcon there is no ContainsKey check here, so ldif must already be
        ' registered.
        Dim ldifShape = _sysShapeDic(ldif)
        Dim cr = 5.0
        Dim iconCtr = 0
        ' The anchor takes its position from ldif.Shape and its size from the registered shape. It
        ' is the unit's left edge, shifted half the height plus 1 in Y.
        Dim accPoint = New SdoPoint(DirectCast(ldif.Shape, SdoShape).Pin)
        accPoint.X -= (ldifShape.Width / 2)
        accPoint.Y += (ldifShape.Height / 2 + 1)

        '漏洩検知器アクセサリ
        If _drawTargetData.DrawAccessoryIcon AndAlso ldif.HasLeakDetector Then
            Dim p1 = New SdoPoint(DirectCast(ldif.Shape, SdoShape).Pin)
            p1.X -= (ldifShape.Width / 2)
            ' iconCtr counts icons already drawn, so each new icon moves 12 units to the right of
            ' the previous one.
            p1.X += iconCtr * (cr * 2 + 2)
            p1.Y += (ldifShape.Height / 2 + 1)
            Dim circle = page.Shapes.AddCircle(p1, cr,
                                    page.Layers.ItemOfText(layerName).Key)
            InitializeShape(circle, layerName)
            circle.PinType = SdoShapePinTypes.CenterMiddle
            Dim txtShape = page.Shapes.AddText(p1, "L", page.Layers.ItemOfText(layerName).Key)
            txtShape.TextFontHeight = 10
            InitializeShape(txtShape, layerName)
            txtShape.PinType = SdoShapePinTypes.CenterMiddle
            circle.Refresh()
            txtShape.Refresh()
            shapeList.Add(circle)
            shapeList.Add(txtShape)
            iconCtr += 1
        End If

        '電池アクセサリ
        If _drawTargetData.DrawBTKitIcon AndAlso ldif.HasBatteryKit Then
            Dim p1 = New SdoPoint(DirectCast(ldif.Shape, SdoShape).Pin)
            p1.X -= (ldifShape.Width / 2)
            p1.X += iconCtr * (cr * 2 + 2)
            p1.Y += (ldifShape.Height / 2 + 1)
            Dim circle = page.Shapes.AddCircle(p1, cr,
                                    page.Layers.ItemOfText(layerName).Key)
            InitializeShape(circle, layerName)
            circle.PinType = SdoShapePinTypes.CenterMiddle
            Dim txtShape = page.Shapes.AddText(p1, "B", page.Layers.ItemOfText(layerName).Key)
            txtShape.TextFontHeight = 10
            InitializeShape(txtShape, layerName)
            txtShape.PinType = SdoShapePinTypes.CenterMiddle
            circle.Refresh()
            txtShape.Refresh()
            shapeList.Add(circle)
            shapeList.Add(txtShape)
            iconCtr += 1
        End If

        If shapeList.Any Then
            ret = page.Shapes.AddGroup(shapeList, page.Layers.ItemOfText(layerName).Key)
            ' The group's LeftBottom anchor is set to the same corner point that the first icon
            ' was drawn from.
            ret.Pin = accPoint
            ret.PinType = SdoShapePinTypes.LeftBottom
        End If
        Return ret
    End Function

#End Region

#Region "指定された室内機のアクセサリアイコン(R,B,I,L)の作成"
    Private Sub AddAccresoryIcon(page As SdoPage, unitInfo As ISystemObject)
        Dim layerName = AccessoryIconLayerName
        Dim shapeList As New SdoShapeList
        ' The unit must already be registered in _sysShapeDic. Letters are collected first by unit
        ' type, and then all are drawn in one pass.
        Dim coreShape = _sysShapeDic(unitInfo)
        Dim cr = 5.0
        Dim accPoint = New SdoPoint(coreShape.Pin)
        accPoint.X -= (coreShape.Width / 2)
        accPoint.Y += (coreShape.Height / 2 + 1)

        Dim accTexts As New List(Of String)
        Dim iu = TryCast(unitInfo, IndoorUnit)
        Dim fs = TryCast(unitInfo, FlowSelector)
        Dim sv = TryCast(unitInfo, ShutoffValve)

        If iu IsNot Nothing Then
            If _drawTargetData.DrawAccessoryIcon Then
                If iu.RemoteControllers.Any OrElse iu.IsFlexAirUseRemocon Then accTexts.Add("R")
                If iu.HasBatteryKit Then accTexts.Add("B")
                If iu.HasLeakDetectorInterface Then accTexts.Add("I")
                If iu.HasLeakDetector Or iu.LDInclude Then accTexts.Add("L")
                ' Two icons fit starting from the unit's left edge. Each extra icon moves the
                ' start 12 units left, so R,B,I,L starts 24 units further left.
                If accTexts.Count > 2 Then
                    accPoint.X -= ((accTexts.Count - 2) * (cr * 2 + 2))
                End If
            End If
        ElseIf fs IsNot Nothing Then
            If _drawTargetData.DrawAccessoryIcon Then
                ' "B" stands for either options or an interface battery kit. When only battery-kit
                ' drawing is on, only options produce "B".
                If fs.Options.Any OrElse fs.HasLDIFBatteryKit Then accTexts.Add("B")
                If fs.HasLeakDetectorInterface Then accTexts.Add("I")
                If fs.HasLeakDetector Then accTexts.Add("L")
            ElseIf _drawTargetData.DrawBTKitIcon Then
                If fs.Options.Any Then accTexts.Add("B")
            End If

            ' Multi masters keep the two-icon allowance. Single masters move a further half width
            ' left, so the last icon starts one full width left of the pin.
            If fs.Master.IsMulti Then
                If accTexts.Count > 2 Then
                    accPoint.X -= ((accTexts.Count - 2) * (cr * 2 + 2))
                End If
            Else
                ' Example: pin X 100, width 40, three icons: 100-20-20=60, minus 2*12 gives 36, so
                ' the icons sit at 36, 48 and 60.
                accPoint.X -= (coreShape.Width / 2)
                If accTexts.Count > 1 Then
                    accPoint.X -= ((accTexts.Count - 1) * (cr * 2 + 2))
                End If
            End If

        ElseIf sv IsNot Nothing Then
            If _drawTargetData.DrawAccessoryIcon Then
                If sv.Options.Any OrElse sv.HasLDIFBatteryKit Then accTexts.Add("B")
                If sv.HasLeakDetectorInterface Then accTexts.Add("I")
                If sv.HasLeakDetector Then accTexts.Add("L")
            ElseIf _drawTargetData.DrawBTKitIcon Then
                If sv.Options.Any Then accTexts.Add("B")
            End If

            ' Shutoff valves use the single-master layout, so the last icon ends at one width left
            ' of the pin.
            accPoint.X -= (coreShape.Width / 2)
            If accTexts.Count > 1 Then
                accPoint.X -= ((accTexts.Count - 1) * (cr * 2 + 2))
            End If
        End If

        If accTexts.Any Then
            For n As Integer = 0 To accTexts.Count - 1
                Dim p1 = New SdoPoint(accPoint)
                ' Each circle and its letter share the centre p1, which steps 12 units per letter
                ' from accPoint.
                p1.X += n * (cr * 2 + 2)
                Dim ellipseShape = page.Shapes.AddCircle(p1, cr,
             page.Layers.ItemOfText(layerName).Key)
                InitializeShape(ellipseShape, layerName)
                ellipseShape.PinType = SdoShapePinTypes.CenterMiddle
                ellipseShape.Refresh()
                Dim text = accTexts(n)
                Dim txtShape = page.Shapes.AddText(p1, text,
                                    page.Layers.ItemOfText(layerName).Key)
                txtShape.TextFontHeight = 10
                InitializeShape(txtShape, layerName)
                txtShape.PinType = SdoShapePinTypes.CenterMiddle
                txtShape.Refresh()
                shapeList.Add(ellipseShape)
                shapeList.Add(txtShape)
            Next

            If shapeList.Any Then
                ' The group is anchored at its LeftBottom corner on accPoint, the start point from
                ' which the icons were laid out.
                Dim iconShape = page.Shapes.AddGroup(shapeList, page.Layers.ItemOfText(layerName).Key)
                iconShape.Pin = accPoint
                iconShape.PinType = SdoShapePinTypes.LeftBottom
            End If
        End If
    End Sub
#End Region

End Class
