Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model

''' <summary>
''' 中央管理画面のイメージ
''' The Central Controls page shows each system as a thumbnail picture of its drawing, and each
''' central controller with its master's image. Both are taken again after a system or a
''' controller has changed.
''' </summary>
Public Class CentralControlImage

    ''' <summary>
    ''' Gives each system and each ventilator of the Ventilators tab that has no thumbnail yet one
    ''' on the Central Controls page, then redraws the thumbnail of ts, or of every system when ts
    ''' is Nothing or the Central Controls system itself (as its tab passes it), from that system's
    ''' page (in the latter two cases a ventilator's thumbnail takes the ventilator's image), and
    ''' takes the controller images again from the image manager. Nothing happens while the central
    ''' control groups belong to another document.
    ''' </summary>
    Public Shared Sub RefreshImage(ByVal document As Model.Document, Optional ByVal ts As TubingSystem = Nothing)
        Dim groups As ThumbnailImageGroups = CentralControl.GetThumbnailGroups()
        If groups Is Nothing OrElse groups.TubingSystem Is Nothing OrElse groups.TubingSystem.Document IsNot document Then
            Return
        End If

        ' A system without a thumbnail gets one right of the others, 600 apart as the groups are laid out;
        ' so does each ventilator of the Ventilators tab (key "HE" & its key).
        Dim central As TubingSystem = groups.TubingSystem
        Dim ventilators = document.TubingSystems.ItemOfText("Ventilators").Ventilators.Cast(Of Ventilator).Select(Function(v) CentralControl._thumbnailHeatExchangerTagKey & v.Key.ToString)
        For Each key As String In document.TubingSystems.Where(Function(s) Not s.IsFixedTab AndAlso Not s.IsTempTubingSystem).Select(Function(s) s.Key.ToString).Concat(ventilators).Where(Function(k) CentralControl.GetThumbnailImageGroup(k) Is Nothing).ToList
            Dim thumbnail As SdoImageShape = central.SdoPage.Shapes.AddImage(New SdoPoint(0, 0), New SdoSize(520, 520), New Bitmap(260, 260), central.ConvertToActiveFloorLayerKey(ReservedLayerKeys.CentralControls))
            thumbnail.PinType = SdoShapePinTypes.CenterMiddle
            Dim right As Double = groups.GetGetMinMaxX()(1)
            thumbnail.Pin = New SdoPoint(If(right > 0, right + 80 + 260, 300), 260)
            ' A moved shape's rectangle follows only on Refresh: the next new thumbnail's place is taken from it.
            thumbnail.Refresh()
            thumbnail.Tag = key
            CentralControl.GetInstance(central).AddThumbnailGroup(thumbnail)
        Next

        For Each group As ThumbnailImageGroup In groups
            For Each thumb As ThumbnailImage In group.Items
                Dim key As Integer
                If ts IsNot Nothing AndAlso ts IsNot groups.TubingSystem AndAlso thumb.SystemKey <> ts.Key.ToString Then Continue For
                If thumb.SystemKey.StartsWith(CentralControl._thumbnailHeatExchangerTagKey) Then
                    ' A ventilator's thumbnail shows the ventilator's own image.
                    Dim ventilator As Tuple(Of TubingSystem, Ventilator) = CentralControl.GetInstance(groups.TubingSystem).getVentilatorInstance(thumb.SystemKey)
                    If ventilator IsNot Nothing Then thumb.tagetObject.Image = ventilator.Item2.Shape.Image
                End If
                If Not Integer.TryParse(thumb.SystemKey, key) OrElse Not document.TubingSystems.Contains(key) Then Continue For

                Dim img As Bitmap = GetSystemImage(document.TubingSystems.Item(key).SdoPage, thumb.tagetObject)
                If img IsNot Nothing Then
                    thumb.tagetObject.Image = img
                End If
            Next

            For Each controllerRef As WeakReference(Of CentralControllerImage) In group.Controllers
                Dim controller As CentralControllerImage = Nothing
                If controllerRef.TryGetTarget(controller) AndAlso controller.Master IsNot Nothing AndAlso controller.ImageShape IsNot Nothing Then
                    controller.ImageShape.Image = document.ImageManager.GetImage(controller.Master.ImageName)
                End If
            Next
        Next

        groups.TubingSystem.SdoPage.Shapes.RefreshAll()
    End Sub

    ''' <summary>
    ''' Draws the visible shapes of page into a bitmap the size of the thumbnail's image (or of the
    ''' thumbnail itself when it has none yet), keeping the drawing's aspect. Nothing when the page
    ''' has no visible shape.
    ''' </summary>
    Private Shared Function GetSystemImage(ByVal page As SdoPage, ByVal thumbnail As SdoImageShape) As Bitmap
        Dim region As New SdoRectRegion
        region.InitMaxMin()
        For Each shape As SdoShape In page.Shapes
            If shape.Layer.Visible AndAlso (shape.RectRegion.Width > 0.0 OrElse shape.RectRegion.Height > 0.0) Then
                region.AddMaxMin(shape.RectRegion)
            End If
        Next
        If region.X1 = Double.MaxValue OrElse region.Width <= 0.0 OrElse region.Height <= 0.0 Then
            Return Nothing
        End If

        Dim size As New Size(CInt(thumbnail.Width), CInt(thumbnail.Height))
        If thumbnail.Image IsNot Nothing Then
            size = thumbnail.Image.Size
        End If
        If size.Width <= 0 OrElse size.Height <= 0 Then
            Return Nothing
        End If

        ' One scale for both directions; the shorter side of the drawing is centred.
        Dim scale As Double = Math.Min(size.Width / region.Width, size.Height / region.Height)
        Dim worldSize As New SdoSize(size.Width / scale, size.Height / scale)
        Dim leftTop As New SdoPoint(region.X1 - (worldSize.Width - region.Width) / 2.0, region.Y2 + (worldSize.Height - region.Height) / 2.0)

        Dim img As New Bitmap(size.Width, size.Height)
        Dim tmpPage As New SdoPage(page.Root)
        tmpPage.Import(page)
        Using imageG As Graphics = Graphics.FromImage(img)
            imageG.Clear(Color.White)
            imageG.PageUnit = GraphicsUnit.Pixel
            Using surface As New SdoDeviceSurface(imageG, New SizeF(size.Width, size.Height))
                Using device As New SdoDevice(surface, False)
                    device.ViewWorldSize = worldSize
                    device.ViewWorldLeftTop = leftTop
                    Using args As New SdoShapeDrawArgs(device)
                        args.ShapeColor = Color.Empty
                        args.GridDraw = False
                        args.PrintMode = True
                        args.PaperDraw = False
                        args.FunctionPointsDraw = False
                        tmpPage.Draw(args)
                    End Using
                End Using
            End Using
        End Using
        tmpPage.Dispose()
        Return img
    End Function

End Class
