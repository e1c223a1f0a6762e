Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class SPGDSSdoWrapper

    ''' <summary>
    ''' IMS組み合せ描画
    ''' Places the units of the active system's IMS combination (set by IMS_Selection) that have no
    ''' shape yet: the outdoor unit with one connection point per indoor unit, and the indoor units in
    ''' a row beside it, 200 apart (IMS_Selection already gives the units it adds these shapes). The
    ''' caller runs the auto tubing and redraws.
    ''' </summary>
    Public Sub DrawCombinationIMS()
        If _activeSystem.IMSCombination Is Nothing OrElse _activeSystem.OutdoorUnits.Count = 0 Then
            Return
        End If

        Dim ou As OutdoorUnit = _activeSystem.OutdoorUnits.Typical
        If ou.Shape Is Nothing Then
            Dim ouShape As SdoImageShape = CType(_activeSystem.SetIMSOutdoorUnitFunctionPoint(), SdoImageShape)
            ou.Shape = ouShape
            ouShape.Tag = ou
        End If

        Dim pin As New SdoPoint(ou.Shape.Pin.X, ou.Shape.Pin.Y - 200)
        For Each iu As IndoorUnit In _activeSystem.IndoorUnits
            pin = New SdoPoint(pin.X + 200, pin.Y)
            If iu.Shape Is Nothing Then
                Dim iuShape As SdoImageShape = _activeSystem.SpgAddSdoImageShape(_activeSystem.SdoPage.Shapes, pin, iu.Master(False).ImageViewName(_activeSystem.Document.Properties.ShowTopView), ObjectTypeKeys.室内機, ReservedLayerKeys.Unit, False)
                iu.Shape = iuShape
                iuShape.Tag = iu
            End If
        Next
    End Sub

End Class
