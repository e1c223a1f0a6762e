' Edits shapes on the tubing system's drawing page: it removes the report-sheet border shape, and
' it walks indoor units that have a drawn shape, adding a centred image shape for each one that
' has an image.
Imports System.Drawing.Imaging
Imports C1.Win.C1List
Imports Belnedex.DrawingObjects
Imports Belnedex.Win.Drawing
Imports MultiLanguageUtility
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid


Partial Public Class TubingSystemDrawing

    Public Sub RemoveSystemBorderReportArea()
        For Each shape As SdoShape In _tubingSystem.SdoPage.Shapes
            ' Matches a shape on layer 105 whose Tag is a String equal to "ReportsSheetArea"; the
            ' Not (<>) form is just an equality test.
            If shape.LayerKey = 105 AndAlso TypeOf shape.Tag Is String AndAlso Not (shape.Tag <> "ReportsSheetArea") Then
                Me._tubingSystem.SdoPage.Shapes.Remove(shape, True)
                ' Leaving the loop right after Remove removes at most one matching shape and stops
                ' enumerating Shapes once it has been modified.
                Exit For
            End If
        Next shape
    End Sub

    Private Sub RefreshUnitControllers()
        For Each indoor As IndoorUnit In _tubingSystem.IndoorUnits
            If indoor.Shape IsNot Nothing Then
                Dim imgUnitController As Image = Nothing
                Dim locationImgSize As New SdoSize()
                If imgUnitController IsNot Nothing Then
                    Dim pinPoint As New SdoPoint()
                    Dim shapeIdc As SdoShape = CType(_tubingSystem.SdoPage.Shapes.AddImage(pinPoint, locationImgSize, imgUnitController), SdoShape)
                    shapeIdc.PinType = SdoShapePinTypes.CenterMiddle
                    shapeIdc.Refresh()
                End If
            End If
        Next
    End Sub
End Class
