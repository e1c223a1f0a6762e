' Prepares the wiring, anchor points and layer lists used when copying CAD information for a
' tubing system, either for the whole system or for one floor. CheckGetObject first builds or
' rebuilds control wiring and the power supply, then appends a location point to the caller's
' list. GetDataLayers appends the layer keys for an input mode, converting them to floor keys when
' both a floor and a tubing system are given. Both methods only append to caller-owned lists, so
' whatever the list already held is kept.
Option Strict Off
Option Explicit On
Imports System.Math
Imports VALVIRIO.SystemDrawing.Model.Dao
Imports MELRERO.SystemDrawing.Common
Imports MELRERO.SystemDrawing.Model
Imports OBDALIA.Framework.Utilities.MultiLanguage
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects

Partial Public Class InstDiaglam
    Inherits System.Windows.Forms.Form

#Region "Copy CAD Information To Spg"
    ''' <summary>
    ''' Returns True when an anchor object exists: a ventilator or ERV kit when ts is Nothing, and
    ''' unconditionally when ts is given, even if no point could be located. fPoints must already be
    ''' a list, since it is only appended to.
    ''' </summary>
    Private Function CheckGetObject(
                               ByVal ts As TubingSystem,
                               ByVal flr As Floor,
                               ByVal ventTs As TubingSystem,
                               ByVal vent As Ventilator,
                               ByVal erv As ERVKit,
                               ByRef fPoints As List(Of SdoFunctionPoint)) As Boolean

        Dim GetfuncPointObj As Boolean = False
        If ts Is Nothing Then
            Dim Leaflist As New List(Of SdoShape)
            If vent IsNot Nothing Then
                GetfuncPointObj = True
                ' Get ventilator functionpoint
                fPoints.Add(New SdoFunctionPoint(SdoFunctionPointTypes.LocationPoint, vent.Shape.Pin))
            End If
            If erv IsNot Nothing Then
                GetfuncPointObj = True
                ' Get erv functionpoint
                fPoints.Add(New SdoFunctionPoint(SdoFunctionPointTypes.LocationPoint, erv.Shape.Pin))
            End If

            ' Ventilator wiring is generated only when at least one ventilator or ERV kit supplied
            ' a point.
            If (GetfuncPointObj = True) AndAlso (Not ventTs Is Nothing) Then
                Dim afWiring As New AutoWiring(ventTs)
                afWiring.Create()
            End If
        Else
            GetfuncPointObj = True
            Dim afWiring As New AutoWiring(ts)

            ' With no floor the whole system is handled; otherwise every wiring call receives the
            ' floor key.
            If flr Is Nothing Then
                ' The manual flag makes the code rebuild existing control wiring objects instead
                ' of generating new wiring; the whole-system case passes 0 where the floor case
                ' passes flr.Key.
                If ts.ManualWiringFlag Then
                    ts.RemakeShapeControlWiringObjects(0)
                Else
                    afWiring.Create()
                End If
                AutoWiring.DrawPowerSupply(ts)
            Else
                If flr.ManualWiringFlag Then
                    ts.RemakeShapeControlWiringObjects(flr.Key)
                    ' Only the per-floor manual path redraws wiring decoration explicitly.
                    afWiring.DrawWiringDecoration(, flr.Key)
                Else
                    afWiring.Create(, flr.Key)
                End If
                AutoWiring.DrawPowerSupply(ts, , flr.Key)
            End If

            If flr Is Nothing Then
                ' The point starts with no location and is added even if the chosen unit has no
                ' shape, so callers can receive a point whose location is Nothing.
                Dim point As New SdoFunctionPoint(SdoFunctionPointTypes.LocationPoint, Nothing)
                ' Large PAC systems anchor on the first indoor unit, all others on the first
                ' outdoor unit.
                If ts.isLargePAC Then
                    If ts.IndoorUnits.Any Then
                        'Hot Fix 202478 未放製冷主機也已出現管線自動連接
                        If ts.IndoorUnits.First.Shape IsNot Nothing Then point.Location = ts.IndoorUnits.First.Shape.Pin
                    End If
                Else
                    If ts.OutdoorUnits.Any Then
                        'Hot Fix 202478 未放製冷主機也已出現管線自動連接
                        If ts.OutdoorUnits.First.Shape IsNot Nothing Then point.Location = ts.OutdoorUnits.First.Shape.Pin
                    End If
                End If
                fPoints.Add(point)

            Else
                ' On a floor, the first outdoor unit is used only if it sits on that floor;
                ' otherwise a riser on the floor is chosen.
                If ts.OutdoorUnits.Any AndAlso ts.OutdoorUnits.First.FloorKey = flr.Key Then
                    Dim point As New SdoFunctionPoint(SdoFunctionPointTypes.LocationPoint, ts.OutdoorUnits.First.Shape.Pin)
                    fPoints.Add(point)
                Else
                    ' X starts at Double.MaxValue as an unset marker, Y at 0.
                    Dim singRiserPointLeft As New SdoPoint(Double.MaxValue, 0) 'default(double)不存在時回傳0,與座標0點無法區分
                    For Each riserItem As Riser In (From tmpOne As Riser In ts.Risers Where tmpOne.FloorKey = flr.Key)
                        ' A riser replaces the current choice only if it is both further left and
                        ' higher. For risers (10,5), (4,2), (8,9) in that order: (10,5) is taken,
                        ' (4,2) fails on Y, (8,9) is taken, giving (8,9). The result depends on
                        ' enumeration order.
                        If riserItem.Shape IsNot Nothing AndAlso riserItem.Shape.Pin.X < singRiserPointLeft.X AndAlso riserItem.Shape.Pin.Y > singRiserPointLeft.Y Then
                            singRiserPointLeft = riserItem.Shape.Pin
                        End If
                    Next
                    ' An unchanged X means no shaped riser was on the floor, so no point is added
                    ' although True is still returned.
                    If singRiserPointLeft.X <> Double.MaxValue Then
                        ' Add singRiserPoint Left more than point 
                        fPoints.Add(New SdoFunctionPoint(SdoFunctionPointTypes.LocationPoint, singRiserPointLeft))
                    End If
                End If
            End If
        End If
        Return GetfuncPointObj
    End Function

    ''' <summary>
    ''' sItem, when given, is stamped with the mode, and with the floor key only in the floor
    ''' branch.
    ''' </summary>
    Private Sub GetDataLayers(ByVal daTaMode As GlobalModule.InputModeTypes,
                              ByRef locallayers As List(Of Integer),
                              ts As TubingSystem,
            flr As Floor,
            Optional ByRef sItem As SysItem = Nothing)

        ' Floor conversion needs both the floor and the tubing system; missing either falls back
        ' to raw layer keys.
        If Not flr Is Nothing AndAlso Not ts Is Nothing Then
            If Not sItem Is Nothing Then
                sItem.FloorKey = flr.Key
                sItem.OutType = daTaMode
            End If
            locallayers.Add(ts.ConvertToFloorLayerKey(_bgMinScaleImageSize, flr.Key))
            locallayers.Add(ts.ConvertToFloorLayerKey(GlobalModule.LayerKeyTypes.BG_Text, flr.Key))
            ' The dimension layer is added unconverted in both branches.
            locallayers.Add(GlobalModule.LayerKeyTypes.BG_TsDimension)
            ' Modes not listed add only the three base layers.
            Select Case daTaMode
                Case GlobalModule.InputModeTypes.Drawing
                    locallayers.Add(ts.ConvertToFloorLayerKey(1, flr.Key))
                    locallayers.Add(ts.ConvertToFloorLayerKey(GlobalModule.LayerKeyTypes.BG_CoolingPipeDes, flr.Key))
                    locallayers.Add(ts.ConvertToFloorLayerKey(11, flr.Key))
                    locallayers.Add(ts.ConvertToFloorLayerKey(120, flr.Key))
                Case GlobalModule.InputModeTypes.CoolingPipe
                    locallayers.Add(ts.ConvertToFloorLayerKey(2, flr.Key))
                    locallayers.Add(ts.ConvertToFloorLayerKey(3, flr.Key))
                Case GlobalModule.InputModeTypes.PowerSupplyLine
                    locallayers.Add(ts.ConvertToFloorLayerKey(4, flr.Key))
                    locallayers.Add(ts.ConvertToFloorLayerKey(5, flr.Key))
            End Select
        Else
            If Not sItem Is Nothing Then
                sItem.OutType = daTaMode
            End If
            locallayers.Add(_bgMinScaleImageSize)
            locallayers.Add(GlobalModule.LayerKeyTypes.BG_Text)
            locallayers.Add(GlobalModule.LayerKeyTypes.BG_TsDimension)
            Select Case daTaMode
                Case GlobalModule.InputModeTypes.Drawing
                    locallayers.Add(1)
                    locallayers.Add(GlobalModule.LayerKeyTypes.BG_CoolingPipeDes)
                    locallayers.Add(11)
                    ' Zone name and space layers are added for Drawing mode only when there is no
                    ' floor conversion.
                    locallayers.Add(GlobalModule.LayerKeyTypes.CB_ZoneName)
                    locallayers.Add(GlobalModule.LayerKeyTypes.CB_SPACE)
                    locallayers.Add(GlobalModule.LayerKeyTypes.CB_SPACE_NAME)
                    locallayers.Add(120)
                Case GlobalModule.InputModeTypes.CoolingPipe
                    locallayers.Add(2)
                    locallayers.Add(3)
                Case GlobalModule.InputModeTypes.PowerSupplyLine
                    locallayers.Add(4)
                    locallayers.Add(5)
            End Select

        End If

    End Sub
#End Region

End Class
