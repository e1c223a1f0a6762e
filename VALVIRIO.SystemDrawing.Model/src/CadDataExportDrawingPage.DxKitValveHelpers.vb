' Helpers for drawing DX kit units with several valves on an exported drawing page, plus
' tube-direction checks. Text labels are placed by DrawText. The valve helpers decide whether an
' indoor unit is a multi-valve DX or TU kit and how far later columns must shift to make room for
' its extra valve rows. Pipe label text is built from a unit's inner-tube sizes and the document's
' length settings. The two tube-direction functions report, as integer codes, which way a tube end
' faces its connected items.
Imports ST.Common
Imports Belnedex.DrawingObjects
Imports Belnedex.ExBook.EC
Imports Belnedex.Win.Drawing
Imports C1.Win.C1Command
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports C1.Win.C1List
Imports C1.Win.C1FlexGrid
Imports Belnedex.CadDrawing
Imports TD.SandDBase
Imports MultiLanguageUtility
Imports TD.SandDomain
Imports TD_Mgd_4._01_11
Imports System.IO.Compression
Imports C1.Win.C1FlexGrid.Util
Imports Belnedex.DrawingObjects.AutoLayoutEngine
Imports C1.Win.C1FlexGrid.Util.Json

Partial Public Class CadDataExportDrawingPage
    '查表欄位在多線畫圖的最小高度

    Private Function DrawText(ByRef newPage As SdoPage, layerName As String, pin As SdoPoint, pinType As SdoShapePinTypes, text As String, Optional fontName As String = "Arial") As SdoShape
        ' The shape is created at the origin and only then moved, so the pin type is set before
        ' the pin. This makes the given point mean the chosen anchor (corner or centre) of the
        ' text.
        Dim txtShape = newPage.Shapes.AddText(New SdoPoint(0, 0), text, -1)
        txtShape.PinType = pinType
        txtShape.Pin = pin
        ' The font is only reassigned when it differs, which avoids a needless property change.
        ' The height is always reset to 10.
        If txtShape.TextFontName <> fontName Then txtShape.TextFontName = fontName
        txtShape.TextFontHeight = 10
        InitializeShape(txtShape, layerName)
        txtShape.Refresh()
        Return txtShape
    End Function
    ''' <summary>
    ''' 多閥碼在X方向是不是最大的?
    ''' </summary>
    ''' <remarks></remarks>
    Private Function IsMostValveDxHorizon(dxManyValveList As List(Of IndoorUnit), target As IndoorUnit) As Boolean
        Dim valCount As Integer = 0
        Dim tempDx As IndoorUnit = Nothing
        ' Only units sharing the target's exact pin X, meaning the same column, are compared.
        For Each dx In dxManyValveList
            If dx.Shape.Pin.X = target.Shape.Pin.X Then
                ' A strict less-than means that on a tie the earlier unit in the list wins. A
                ' target with the same count that comes later returns False.
                If valCount < dx.GetDxValveCount Then
                    valCount = dx.GetDxValveCount
                    tempDx = dx
                End If
            End If
        Next
        ' If no unit in the column has more than zero valves, tempDx stays Nothing and the result
        ' is False.
        If tempDx Is target Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 回傳要位移的X量，依據計算過的閥碼數量來判斷
    ''' </summary>
    ''' <param name="dxManyValveList"></param>
    ''' <param name="checkUnitX"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetOffsetXForDxValve(dxManyValveList As List(Of IndoorUnit), checkUnitX As Integer) As Integer

        Dim returnOffsetX As Integer = 0
        Dim colSpace As New Dictionary(Of Integer, Integer) '位移車子row
        Dim intIu_Pin As Integer
        Dim intOffsetX As Integer
        ' Each distinct pin X (a column) keeps the largest extra height (valve count minus one,
        ' times _titleHeight). A single-valve unit adds nothing.
        For Each dx In dxManyValveList
            intIu_Pin = dx.Shape.Pin.X
            intOffsetX = (dx.GetDxValveCount - 1) * _titleHeight
            If colSpace.ContainsKey(intIu_Pin) Then
                If colSpace(intIu_Pin) < intOffsetX Then
                    colSpace(intIu_Pin) = intOffsetX
                End If
            Else
                colSpace.Add(intIu_Pin, intOffsetX)
            End If
        Next
        ' Sums the column offsets for every column at or left of checkUnitX. Example with
        ' _titleHeight 20: units at X=100 with 3 and 2 valves and at X=300 with 4 valves give
        ' column 100 = 40 and column 300 = 60. checkUnitX 200 returns 40, and 300 returns 100.
        For Each kvpValve In colSpace
            If kvpValve.Key <= checkUnitX Then returnOffsetX += kvpValve.Value
        Next
        Return returnOffsetX
    End Function

    Private Function GetDxInnerTubeInfoText(ts As TubingSystem, dx As IndoorUnit, targetTube As GlobalModule.DxInnerMark, fs As Boolean, cl As Boolean) As String
        Dim newLine As String = ""
        ' With fs set, the label lists liquid / discharge / suction sizes. Otherwise it lists
        ' liquid / suction only.
        If fs Then
            Dim DxBranchInfo As IndoorUnit.DxInnerTube = dx.DxDetailTubes.Item(targetTube)
            Dim targetLength As String = ts.Document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Length, dx.DxDetailTubes.Item(targetTube).Length, False, False)
            Dim targetLengthUnit As String = ts.Document.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Length, False)
            Dim targetS As String = FixedDatas.GetPipeDiameterText(ts.Document, dx.DxDetailTubes.Item(targetTube).SuctionSize, True)
            Dim targetL As String = FixedDatas.GetPipeDiameterText(ts.Document, dx.DxDetailTubes.Item(targetTube).LiquidSize, True)
            Dim targetD As String = FixedDatas.GetPipeDiameterText(ts.Document, dx.DxDetailTubes.Item(targetTube).DischargeSize, True)
            ' Whether length is shown comes from _systemItem.Document, while the length and unit
            ' text come from ts.Document. cl puts the length on its own line instead of separating
            ' it with a space.
            If _systemItem.Document.Properties.ShowPipeLength = True Then
                If cl Then
                    newLine = targetLength & targetLengthUnit & ControlChars.NewLine & targetL & " / " & targetD & " / " & targetS
                Else
                    newLine = targetLength & targetLengthUnit & " " & targetL & " / " & targetD & " / " & targetS
                End If
            Else
                newLine = targetL & " / " & targetD & " / " & targetS
            End If
        Else
            Dim DxBranchInfo As IndoorUnit.DxInnerTube = dx.DxDetailTubes.Item(targetTube)
            Dim targetLength As String = ts.Document.UnitSetting.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Length, dx.DxDetailTubes.Item(targetTube).Length, False, False)
            Dim targetLengthUnit As String = ts.Document.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Length, False)
            Dim targetS As String = FixedDatas.GetPipeDiameterText(ts.Document, dx.DxDetailTubes.Item(targetTube).SuctionSize, True)
            Dim targetL As String = FixedDatas.GetPipeDiameterText(ts.Document, dx.DxDetailTubes.Item(targetTube).LiquidSize, True)
            If _systemItem.Document.Properties.ShowPipeLength = True Then

                If cl Then
                    newLine = targetLength & targetLengthUnit & ControlChars.NewLine & targetL & " / " & targetS
                Else
                    newLine = targetLength & targetLengthUnit & " " & targetL & " / " & targetS
                End If
            Else
                newLine = targetL & " / " & targetS
            End If
        End If
        Return newLine
    End Function

    '此DX為多閥碼DX配置
    Private Function IsDownItemDxKit(unit As ISystemObject) As Boolean
        ' Only the first out item at each step is followed: unit, then a Tube, then an IndoorUnit.
        ' Any other shape along this path gives False.
        If unit Is Nothing Then Return False
        If unit.OutItems.Count <= 0 Then Return False
        Dim _tube As Tube = TryCast(unit.OutItems(0), Tube)
        If _tube Is Nothing Then Return False
        If _tube.OutItems.Count <= 0 Then Return False
        Dim iu As IndoorUnit = TryCast(_tube.OutItems(0), IndoorUnit)
        ' MasterDivision is checked here because IsIndoorUnitDxKitMultiValve reads it without a
        ' null check.
        If iu Is Nothing OrElse iu.MasterDivision Is Nothing Then Return False
        If IsIndoorUnitDxKitMultiValve(iu) = False Then Return False
        Return True
    End Function

    Private Function IsIndoorUnitDxKitMultiValve(iu As IndoorUnit) As Boolean
        ' Accepts DX套件_3, DX套件_4 and TU套件 kits, but only when they have more than one valve.
        ' Callers must ensure MasterDivision is not Nothing.
        If iu.MasterDivision.TypeEnum <> GlobalModule.UnitTypeEnum.DX套件_3 AndAlso
           iu.MasterDivision.TypeEnum <> GlobalModule.UnitTypeEnum.DX套件_4 AndAlso
           iu.MasterDivision.TypeEnum <> GlobalModule.UnitTypeEnum.TU套件 Then Return False
        If iu.GetDxValveCount <= 1 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Unlike IsIndoorUnitDxKitMultiValve, TU kits are excluded here. Units whose master
    ''' is already flagged ValveMove or ValveMoveCross are skipped too.
    ''' </summary>
    Private Function IsValveSizeMoveDxKitIU(iu As IndoorUnit) As Boolean
        If iu.MasterDivision Is Nothing OrElse
           (iu.MasterDivision.TypeEnum <> GlobalModule.UnitTypeEnum.DX套件_3 AndAlso
            iu.MasterDivision.TypeEnum <> GlobalModule.UnitTypeEnum.DX套件_4) Then Return False
        If iu.Master(False) Is Nothing OrElse iu.Master(False).SpecialActionKey = GlobalModule.SpecialActionKey.ValveMove OrElse
           iu.Master(False).SpecialActionKey = GlobalModule.SpecialActionKey.ValveMoveCross Then Return False
        ' After the type and master checks, a single valve still disqualifies the unit, as in
        ' IsIndoorUnitDxKitMultiValve.
        If iu.GetDxValveCount <= 1 Then Return False
        Return True
    End Function


    Private Function GetTubeLastToConnectCondition(ByVal unit As ISystemObject) As Integer
        ' The negative codes are -1 for no unit, -2 for not a tube and -3 for a tube flagged
        ' NoConnectionError. Any other result is an ActionDirectionType cast to Integer.
        If unit Is Nothing Then
            Return -1
        End If
        Dim thisTube As Tube = TryCast(unit, Tube)
        If thisTube Is Nothing Then Return -2
        '管未連接完整
        If thisTube.NoConnectionError Then Return -3
        Dim thisTubeFirstPoint As SdoPoint = thisTube.GetFirstVertex
        Dim thisTubeLastPoint As SdoPoint = thisTube.GetLastVertex
        ' With no out items, the first in item is the reference. If it is nearer the first vertex,
        ' the last vertex is the outgoing end (出). Squared distances are enough to compare, and a
        ' tie falls to 入.
        If thisTube.OutItems.Count < 1 Then
            Dim oneInItem As SdoPoint = thisTube.InItems.Item(0).Shape.Pin
            Dim f1 As Double = GetDistanceSquare(oneInItem, thisTubeFirstPoint)
            Dim l1 As Double = GetDistanceSquare(oneInItem, thisTubeLastPoint)
            If f1 < l1 Then Return SpgBasicLogic.ActionDirectionType.出

            Return SpgBasicLogic.ActionDirectionType.入
        Else
            ' With out items, the first out item is the reference. If it is nearer the first
            ' vertex, the last vertex faces inward (入); otherwise it faces out.
            Dim oneOutItem As SdoPoint = thisTube.OutItems.Item(0).Shape.Pin
            Dim f1 As Double = GetDistanceSquare(oneOutItem, thisTubeFirstPoint)
            Dim l1 As Double = GetDistanceSquare(oneOutItem, thisTubeLastPoint)
            If f1 < l1 Then Return SpgBasicLogic.ActionDirectionType.入

            Return SpgBasicLogic.ActionDirectionType.出
        End If
    End Function

    Private Function GetTubeStartToConnectCondition(ByVal unit As ISystemObject) As Integer
        If unit Is Nothing Then
            Return -1
        End If
        Dim thisTube As Tube = TryCast(unit, Tube)
        If thisTube Is Nothing Then Return -2
        '管未連接完整
        If thisTube.NoConnectionError Then Return -3
        Dim thisTubeFirstPoint As SdoPoint = thisTube.GetFirstVertex
        Dim thisTubeLastPoint As SdoPoint = thisTube.GetLastVertex
        ' This mirrors GetTubeLastToConnectCondition but reports the first vertex. An in item
        ' nearest the first vertex makes it the incoming end (入).
        If unit.InItems.Count >= 1 Then
            Dim oneInItem As SdoPoint = thisTube.InItems.Item(0).Shape.Pin
            Dim f1 As Double = GetDistanceSquare(oneInItem, thisTubeFirstPoint)
            Dim l1 As Double = GetDistanceSquare(oneInItem, thisTubeLastPoint)
            If f1 < l1 Then Return SpgBasicLogic.ActionDirectionType.入

            Return SpgBasicLogic.ActionDirectionType.出
        Else
            ' With no in items, an out item nearest the first vertex makes the first vertex the
            ' outgoing end (出). A tie falls to 入.
            Dim oneOutItem As SdoPoint = thisTube.OutItems.Item(0).Shape.Pin
            Dim f1 As Double = GetDistanceSquare(oneOutItem, thisTubeFirstPoint)
            Dim l1 As Double = GetDistanceSquare(oneOutItem, thisTubeLastPoint)
            If f1 < l1 Then Return SpgBasicLogic.ActionDirectionType.出

            Return SpgBasicLogic.ActionDirectionType.入
        End If
    End Function

#Region "Old Code"
    Private Sub InitialTube(ByRef newPage As SdoPage, ByRef tb As Tube, ByRef shape As SdoShape)
        ' Both tb and shape are returned through ByRef. The new Tube is registered in
        ' _systemItem.Tubes before its shape exists.
        tb = _systemItem.Tubes.Add
        shape = newPage.Shapes.AddRightAnglePolylineShape(_systemItem.ConvertToActiveFloorLayerKey(1))
        ' Shape and tube are linked both ways, through Tag and through tb.Shape, so either can be
        ' reached from the other.
        shape.Tag = tb
        tb.Shape = shape

        _systemItem.InitializeSpgSdoPolylineShape(shape, GlobalModule.InputModeTypes.冷媒配管, 0)
        ' These settings run after InitializeSpgSdoPolylineShape, so the colour, width and rounded
        ' corners (radius 10) are the values left on the shape.
        tb.Shape.LineColor = GlobalModule.SpgDrawingConfig.InitRefrigerantTube_2way
        tb.Shape.LineWidth = 1
        tb.Shape.VertexCornerType = SdoVertexCornerTypes.丸
        tb.Shape.VertexCornerRadius = 10
    End Sub

#End Region

End Class
