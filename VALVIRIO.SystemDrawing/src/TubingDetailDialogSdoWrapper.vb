' Draws the drawing surface of a tubing detail dialog and handles its events, building on
' SdoWrapperBase. AddSdoPage creates pages. The background routine rebuilds a square sheet sized
' from BlockCount, with locked center lines, a coarse 200-unit grid and a fine 10-unit grid, all
' on the reserved background layer. Setting BlockCount calls RefreshDrawArea. Events of the active
' page come out as this class's own events: right clicks raise ShowPopupMenu and zoom changes
' raise ZoomChanged, while found search points are snapped to the 10-unit fine grid.
Option Strict Off
Option Explicit On

Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model

Friend Class TubingDetailDialogSdoWrapper
    Inherits SdoWrapperBase

    ''' <summary>表示順（0：最背面）</summary>
    Private Enum ReservedZOrders
        BackGround = 0
    End Enum

    Public Sub New(ByVal root As Root)
        MyBase.New(root)
    End Sub

    ''' <summary>
    ''' Number of 200-unit blocks along each side; the page is always square because both directions
    ''' read this one value.
    ''' </summary>
    Private _blockCount As Integer = 10
    Public Property BlockCount() As Integer
        Get
            Return _blockCount
        End Get
        Set(ByVal value As Integer)
            _blockCount = value
            ' Calls RefreshDrawArea after storing the value, even when the new value equals the
            ' old one.
            RefreshDrawArea(Nothing)
        End Set
    End Property

    Protected Overrides Sub InitializeSdoPageBackGround(ByVal page As SdoPage)
        Const BLOCK_SIZE_H As Integer = 200
        Const BLOCK_SIZE_V As Integer = 200

        Dim blockcount_h As Integer = BlockCount '--The number of the blocks horizontal
        Dim blockcount_v As Integer = BlockCount '--The number of the blocks vertical

        Dim newshape As SdoLineShape = Nothing
        Dim system As TubingSystem = Nothing

        ' Example: with the default 10 blocks the page is 2000 by 2000 units.
        Dim pagewidth As Double = BLOCK_SIZE_H * blockcount_h
        Dim pageheight As Double = BLOCK_SIZE_V * blockcount_v

        page.PaperOriginalSize = New Size(pagewidth, pageheight)

        ' Removing the earlier background shapes first keeps repeated calls from stacking
        ' duplicate grids on the page.
        _activeSystem.Drawing.RemoveShapesByLayerKey(page, ReservedLayerKeys.Background)

        ' Each added line is given a z index one higher than the line before, starting from
        ' Integer.MinValue.
        Dim startZidx As Integer = Integer.MinValue
        '--draw the center gridlines
        If SpgDrawingConfig.PageCenterColor <> Color.Empty Then
            Dim isvert As Boolean
            For idx As Integer = 0 To 1
                'V
                isvert = (idx = 0)
                newshape = CType(page.Shapes.Add(SdoShapeTypes.線分, startZidx, -1), SdoLineShape)
                If isvert And Not (system Is Nothing) Then
                    system.LastGridShape = newshape
                End If
                With newshape
                    .LayerKey = ReservedLayerKeys.Background
                    .Closed = False
                    .LineColor = SpgDrawingConfig.PageCenterColor
                    .Vertexes.Clear()
                    If isvert Then
                        .Vertexes.Add(New SdoPoint(pagewidth / 2, 0))
                        .Vertexes.Add(New SdoPoint(pagewidth / 2, pageheight))
                    Else
                        .Vertexes.Add(New SdoPoint(0, pageheight / 2))
                        .Vertexes.Add(New SdoPoint(pagewidth, pageheight / 2))
                    End If
                    ' Locking movement stops users from dragging grid lines, and z order 0 places
                    ' each line in the back-most position.
                    .MoveLocked = True
                    .ZOrder(ReservedZOrders.BackGround)
                    .Refresh()
                End With
                startZidx += 1
            Next
        End If

        For gtype As Integer = 0 To 1
            Dim gsize As Integer
            If gtype = 0 Then 'thicker gridlines
                gsize = BLOCK_SIZE_H
            Else
                ' The fine spacing is 200 / 20 = 10 units, the same step that ShapePointSearching
                ' snaps to.
                gsize = BLOCK_SIZE_V / 20
            End If
            Dim idx As Double
            For isVert As Integer = 0 To 1
                ' Vertical lines step across the width, and horizontal lines step down the height.
                Dim pagehw As Double = If(isVert = 0, pagewidth, pageheight)
                Dim gwx As Double = gsize
                Dim blnPositve As Boolean = (gwx >= 0)
                idx = 0
                Do While If(blnPositve, idx <= pagehw, idx >= pagehw)
                    ' A fine line that falls on a multiple of 200 is skipped because a coarse line
                    ' already sits there. With 10 blocks this gives 11 coarse lines (0 to 2000)
                    ' and 190 fine lines in each direction.
                    If gtype = 0 Or (gtype = 1 And ((idx Mod BLOCK_SIZE_H) > 0)) Then
                        newshape = CType(page.Shapes.Add(SdoShapeTypes.線分, startZidx, -1), SdoLineShape)
                        With newshape
                            .LayerKey = ReservedLayerKeys.Background
                            .Closed = False
                            .LineColor = If(gtype = 0, SpgDrawingConfig.GridColor, SpgDrawingConfig.GridLightColor)
                            .Vertexes.Clear()
                            If isVert = 0 Then
                                .Vertexes.Add(New SdoPoint(idx, 0))
                                .Vertexes.Add(New SdoPoint(idx, pageheight))
                            Else
                                .Vertexes.Add(New SdoPoint(0, idx))
                                .Vertexes.Add(New SdoPoint(pagewidth, idx))
                            End If
                            .MoveLocked = True
                            .ZOrder(ReservedZOrders.BackGround)
                            .Refresh()
                        End With
                        startZidx += 1
                    End If
                    idx += gwx
                Loop
            Next
        Next

    End Sub

    Public Overloads Function AddSdoPage(ByVal container As Control) As SdoPage
        Dim page As SdoPage = Nothing

        page = New SdoPage(_sdo)
        page.Tag = Nothing
        page.OwnerContainer = container
        ' Undo buffering is turned off before TubingSystem.InitializeSdoPage sets the page up.
        page.UndoBuffers.Enabled = False

        TubingSystem.InitializeSdoPage(page, True)

        ' Hides function points on every layer the page holds after initialization.
        For Each lay As SdoLayer In page.Layers
            lay.FunctionPointsVisible = False
        Next

        Return page
    End Function

#Region " Page things "
    Private Sub _sdoActivePage_MouseDown(ByVal sender As Object, ByVal e As SdoMouseEventArgs) Handles _sdoActivePage.MouseDown
        Select Case e.Button
            Case MouseButtons.Right
                With _sdoActivePage
                    ' The popup is raised only in shape operation mode with the select action
                    ' active, and never while the left button is also held down.
                    If .OperationMode = SdoOperationModes.Shape And .ActionMode = SdoActionModes.選択 Then
                        If (Control.MouseButtons And MouseButtons.Left) = 0 Then
                            RaiseEvent ShowPopupMenu(e.Location)
                        End If
                    End If
                End With
        End Select
    End Sub

    Private Sub _sdoActivePage_ShapePointSearching(ByVal sender As Object, ByVal e As SdoPointSearchingEventArgs) Handles _sdoActivePage.ShapePointSearching
        ' Rounds each coordinate to the nearest multiple of 10, so 123 becomes 120 and 127 becomes
        ' 130. Math.Round defaults to round-half-to-even, so 25 becomes 20 and 35 becomes 40.
        e.SearchFoundPointDatas.FoundPoint.X = Math.Round(e.SearchFoundPointDatas.FoundPoint.X / 10) * 10
        e.SearchFoundPointDatas.FoundPoint.Y = Math.Round(e.SearchFoundPointDatas.FoundPoint.Y / 10) * 10
    End Sub

    Public Event ZoomChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Re-raises the page's zoom change with the original sender, so hosts need not subscribe to
    ''' the page itself.
    ''' </summary>
    Private Sub _sdoActivePage_ZoomChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _sdoActivePage.ZoomChanged
        RaiseEvent ZoomChanged(sender, e)
    End Sub
#End Region

#Region " Events "
    Public Delegate Sub SystemPastedEventHandler(ByVal point As SdoPoint)
    Public Event SystemPasted As SystemPastedEventHandler

    Public Delegate Sub SystemRemovedEventHandler()
    Public Event SystemRemoved As SystemRemovedEventHandler

    ''' <summary>
    ''' Raised from the right-click handler with the location taken from the page's mouse event.
    ''' </summary>
    Public Delegate Sub ShowPopupMenuEventHandler(ByVal point As Drawing.Point)
    Public Event ShowPopupMenu As ShowPopupMenuEventHandler

    Public Delegate Sub ShapeSelectedEventHandler(ByVal shape As SdoShape)
    Public Event ShapeSelected As ShapeSelectedEventHandler
#End Region

End Class
