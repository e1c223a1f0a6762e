Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class SPGDSSdoWrapper

    ''' <summary>
    ''' IMS組み合せ描画
    ''' Places the units of the active system's IMS combination (set by IMS_Selection) that have no
    ''' shape yet: the outdoor unit with one connection point per indoor unit, and the indoor units in
    ''' a row beside it, 200 apart (IMS_Selection.PlaceUnits, which IMS_Selection's OK already runs).
    ''' The caller runs the auto tubing and redraws.
    ''' </summary>
    Public Sub DrawCombinationIMS()
        If _activeSystem.IMSCombination Is Nothing OrElse _activeSystem.OutdoorUnits.Count = 0 Then
            Return
        End If

        IMS_Selection.PlaceUnits(_activeSystem)
    End Sub

End Class
