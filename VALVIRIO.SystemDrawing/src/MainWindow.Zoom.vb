' Keeps the active page's zoom, the zoom percentage label and the ribbon zoom slider in step, and
' handles the fit-to-system and project-properties ribbon commands. The zoom buttons and the
' slider call SetZoom on the active page, and zoom changes are handled in _sdoWrapper_ZoomChanged,
' which clamps the zoom, updates the label and moves the slider. Two flags stop these handlers
' from driving each other: the slider handler sets _noChange so ZoomChanged leaves the slider
' alone, and ZoomChanged sets _noChangeSlider so its own slider move is ignored. When
' IsSelCentralControl is true, the shown percentage is the page zoom divided by 0.4, so the
' 30–800% display range is 12–320 on the page.
Imports VALVIRIO.SystemDrawing.Model
Imports C1.Win.C1Command
Imports C1.Win.C1Ribbon
Imports Belnedex.DrawingObjects
Imports System.Drawing.Drawing2D

Partial Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow

#Region "メンバ変数宣言"
#End Region

    '2018/11 Zoom機能を拡張、Bizoneの拡大にも対応
    ''' <summary>
    ''' Clamps the zoom to the allowed range and syncs the label and slider. It reads and sets the
    ''' page zoom, so calling SetZoom from here raises this event again.
    ''' </summary>
    Private Sub _sdoWrapper_ZoomChanged(sender As Object, e As EventArgs) Handles _sdoWrapper.ZoomChanged
        'Zoom中のCal結果表示しないよう閉じる
        _sdoWrapper.HidePipeDiameterEditPanel(0)
        _sdoWrapper.EditTubingTextBoxUIDispose()


        ' In this mode b is the displayed percentage, not the page zoom; the limits 12 and 320 are
        ' 30% and 800% multiplied by 0.4.
        If IsSelCentralControl() Then
            Dim pxlPt As New System.Drawing.Point(_sdoActivePage.ScreenDevice.ViewPixelLeft, 100)
            localZoomChange = True
            Dim b As Double = 0
            b = _sdoActivePage.Zoom / 0.4
            If b < 30 Then
                _sdoActivePage.SetZoom(12, GetPixcelLeftTop)
                b = 30
            ElseIf b > 800 Then
                _sdoActivePage.SetZoom(320, GetPixcelLeftTop)
                b = 800
            End If
            _zoomLabel.Text = b.ToString("0") & "%"
            ' _noChange is True only while the slider handler is applying a zoom, so the slider is
            ' not moved back under the user's drag.
            If _noChange = False Then
                Dim value As Integer = 0
                ' up
                If b < 100 Then
                    ' Maps 1..100% to slider values -100..0. For example, 30% gives (100/99)*29 -
                    ' 100, which is about -70.7 and is stored as -71.
                    value = (100 / 99) * (b - 1) + -100
                ElseIf b > 100 Then 'down
                    ' Maps 100..800% to slider values 0..100. For example, 450% gives
                    ' (100/700)*350 = 50. Exactly 100% leaves value at 0.
                    value = (100 / 700) * (b - 100) + 0
                End If
                ' Results outside the slider's own range are dropped rather than clamped, so the
                ' slider keeps its old position.
                If value >= _zoomTrackBar.Minimum AndAlso value <= _zoomTrackBar.Maximum Then
                    ' Raising _noChangeSlider makes RibbonTrackBar1_ValueChanged return at once,
                    ' so this programmatic move does not set a new zoom.
                    _noChangeSlider = True
                    _zoomTrackBar.Value = value
                    _noChangeSlider = False
                End If
            End If
        Else
            ' Outside the central-control mode the page zoom is the displayed percentage itself,
            ' limited to 1..800.
            If _sdoActivePage.Zoom < 1 Then
                _sdoActivePage.SetZoom(1, GetPixcelLeftTop)
            ElseIf _sdoActivePage.Zoom > 800 Then
                _sdoActivePage.SetZoom(800, GetPixcelLeftTop)
            End If
            _zoomLabel.Text = _sdoActivePage.Zoom.ToString("0") & "%"
            If _noChange = False Then
                Dim value As Integer = 0
                '2019/08 Zoom変更時のスライドの動き変更
                If _sdoActivePage.Zoom < 100 Then
                    value = (100 / 99) * (_sdoActivePage.Zoom - 1) + -100
                ElseIf _sdoActivePage.Zoom > 100 Then 'down
                    value = (100 / 700) * (_sdoActivePage.Zoom - 100) + 0
                End If
                If value >= _zoomTrackBar.Minimum AndAlso value <= _zoomTrackBar.Maximum Then
                    _noChangeSlider = True
                    _zoomTrackBar.Value = value
                    _noChangeSlider = False
                End If
            End If
        End If
    End Sub

    Private Sub _zoomInRibbonButton_Click(sender As Object, e As EventArgs) Handles _zoomInRibbonButton.Click
        ' Steps the page zoom by 10 and keeps the current view's top-left pixel as the anchor.
        Dim zoomMag As Double = _sdoActivePage.Zoom + 10
        If IsSelCentralControl() Then
            ' The limit is checked on the displayed percentage. For example, page zoom 315 becomes
            ' 325, which is 812.5% and exceeds 800, so the zoom is set to 320, which is 800%.
            If CDec(ConvertValue.Round(zoomMag / 0.4, 2)) > 800 Then
                zoomMag = 320
            End If
        Else
            If zoomMag > 800 Then
                zoomMag = 800
            End If
        End If
        _sdoActivePage.SetZoom(zoomMag, GetPixcelLeftTop)
    End Sub

    Private Sub _zoomOutRibbonButton_Click(sender As Object, e As EventArgs) Handles _zoomOutRibbonButton.Click
        Dim zoomMag As Double = _sdoActivePage.Zoom - 10
        If IsSelCentralControl() Then
            ' For example, page zoom 20 becomes 10, which is 25% and is below 30, so the zoom is
            ' set to 12, which is 30%.
            If CDec(ConvertValue.Round(zoomMag / 0.4, 2)) < 30 Then
                zoomMag = 12
            End If
        Else
            If zoomMag < 1 Then
                zoomMag = 1
            End If
        End If
        _sdoActivePage.SetZoom(zoomMag)
    End Sub

    Private Sub RibbonTrackBar1_ValueChanged(sender As Object, e As EventArgs) Handles _zoomTrackBar.ValueChanged
        ' Set by _sdoWrapper_ZoomChanged while it moves the slider itself; that change must not be
        ' turned back into a zoom.
        If _noChangeSlider Then
            Return
        End If
        _noChange = True
        If _sdoActivePage IsNot Nothing Then
            If IsSelCentralControl() Then
                Dim zoom As Integer = 100
                ' Values within 5 of zero snap to 0 so the slider settles on exactly 100%.
                If _zoomTrackBar.Value <= 5 AndAlso _zoomTrackBar.Value >= -5 Then
                    _zoomTrackBar.Value = 0
                End If
                With _zoomTrackBar
                    If (.Value * 0.4D) < 0 Then
                        ' Inverse of the mapping in _sdoWrapper_ZoomChanged. For example, slider
                        ' -71 gives 0.99*29 + 1 = 29.71, stored as 30; slider 100 gives 7*100 +
                        ' 100 = 800. Slider 0 leaves zoom at 100.
                        zoom = 0.99 * (.Value - -100) + 1
                    ElseIf (.Value * 0.4D) > 0 Then
                        zoom = 7.0 * (.Value - 0) + 100
                    End If
                End With

                If zoom > 800 Then
                    zoom = 800
                ElseIf zoom < 30 Then
                    zoom = 30
                End If

                ' The current top-left pixel is passed as the anchor only when zooming in; zooming
                ' out calls SetZoom without it.
                If _sdoActivePage.Zoom / 0.4 < zoom Then
                    _sdoActivePage.SetZoom((zoom * 0.4D), GetPixcelLeftTop)
                Else
                    _sdoActivePage.SetZoom((zoom * 0.4D))
                End If
            Else
                Dim zoom As Integer = 100
                If _zoomTrackBar.Value <= 5 AndAlso _zoomTrackBar.Value >= -5 Then
                    _zoomTrackBar.Value = 0
                End If
                With _zoomTrackBar
                    'Zoom995で変更
                    If (.Value) < 0 Then
                        zoom = 0.99 * (.Value - -100) + 1
                    ElseIf (.Value) > 0 Then
                        zoom = 7.0 * (.Value - 0) + 100
                    End If
                End With

                If zoom > 800 Then
                    zoom = 800
                ElseIf zoom < 1 Then
                    zoom = 1
                End If

                If _sdoActivePage.Zoom < zoom Then
                    _sdoActivePage.SetZoom(zoom, GetPixcelLeftTop)
                Else
                    _sdoActivePage.SetZoom(zoom)
                End If
            End If
        End If
        _noChange = False
    End Sub

    ''' <summary>
    ''' Returns the current top-left pixel of the active page's view as (left, top), used as the
    ''' anchor for SetZoom.
    ''' </summary>
    Private Function GetPixcelLeftTop() As System.Drawing.Point
        Dim pixcelTop As Integer = _sdoActivePage.ScreenDevice.ViewPixelTop
        Dim pixcelLeft As Integer = _sdoActivePage.ScreenDevice.ViewPixelLeft
        Return New System.Drawing.Point(pixcelLeft, pixcelTop)
    End Function


#Region "特定のシステム全体を表示"
    Private Sub _fitPageRibbonButton_Click(sender As Object, e As EventArgs) Handles _fitPageRibbonButton.Click
        If _activeDocument Is Nothing OrElse _activeSystem Is Nothing OrElse _activeSystem.SdoPage Is Nothing Then Return

        ' Starts from the system's border rectangle; the Ventilators and ERV cases replace it with
        ' a box around their items.
        Dim Area As New SdoRectRegion(_activeSystem.BorderRect.X1, _activeSystem.BorderRect.Y1, _activeSystem.BorderRect.X2 + 1.0, _activeSystem.BorderRect.Y2)
        Select Case _activeSystem.SystemName
            Case "Ventilators"
                If _activeSystem.Ventilators.Any Then
                    ' Bounding box of the item pins, with 200 added on the maximum sides to take
                    ' in the last item.
                    Area.X1 = _activeSystem.Ventilators.Min(Function(item) item.Shape.Pin.X)
                    Area.X2 = _activeSystem.Ventilators.Max(Function(item) item.Shape.Pin.X) + 200
                    Area.Y1 = _activeSystem.Ventilators.Min(Function(item) item.Shape.Pin.Y)
                    Area.Y2 = _activeSystem.Ventilators.Max(Function(item) item.Shape.Pin.Y) + 200
                    ' Snaps the box outward to a 200-unit grid. For example, pins from X 130 to
                    ' 570 give X1 = 130 and X2 = 770, which become 0 and ((769 \ 200) * 200) + 200
                    ' = 800.
                    Area.X1 = (Area.X1 \ 200) * 200
                    Area.Y2 = ((Area.Y2 - 1) \ 200) * 200 + 200
                    Area.X2 = ((Area.X2 - 1) \ 200) * 200 + 200
                    Area.Y1 = (Area.Y1 \ 200) * 200
                Else
                    ' With no ventilators the command does nothing, rather than zooming to the
                    ' border rectangle.
                    Return
                End If
            Case "ERV"
                If _activeSystem.ERVKits.Any Then
                    Area.X1 = _activeSystem.ERVKits.Min(Function(item) item.Shape.Pin.X)
                    Area.X2 = _activeSystem.ERVKits.Max(Function(item) item.Shape.Pin.X) + 200
                    Area.Y1 = _activeSystem.ERVKits.Min(Function(item) item.Shape.Pin.Y)
                    Area.Y2 = _activeSystem.ERVKits.Max(Function(item) item.Shape.Pin.Y) + 200
                    Area.X1 = (Area.X1 \ 200) * 200
                    Area.Y2 = ((Area.Y2 - 1) \ 200) * 200 + 200
                    Area.X2 = ((Area.X2 - 1) \ 200) * 200 + 200
                    Area.Y1 = (Area.Y1 \ 200) * 200
                Else
                    Return
                End If
        End Select

        ' A box with Width 1 or Height 0 is not used; ZoomAll shows the whole page instead.
        If Not Area.Width = 1 AndAlso Not Area.Height = 0 Then
            _sdoActivePage.ZoomArea(Area)
        Else
            _sdoActivePage.ZoomAll()
        End If

    End Sub

#End Region

#Region "ファイル・プロパティを開く"
    Private WithEvents fileProperty_Project_dialog As FileProperty
    Private Sub _ribbonButton_Project_Click(sender As Object, e As EventArgs) Handles _ribbonButton_Project.Click


        ' The region and cycle are read before the dialog runs so a change made in the dialog can
        ' be detected afterwards.
        Dim SecondRegion As GlobalModule.SecondRegionKeys = _activeDocument.Properties.SecondRegion
        Dim Cycle As CycleKeys = _activeDocument.Properties.Cycle


        fileProperty_Project_dialog = New FileProperty(_root, PropertyMode.Project, _activeDocument, Nothing, Nothing)
        If fileProperty_Project_dialog.ShowDialog(Me) = DialogResult.OK Then 'TubingSystem Margin変更後やらない手あり
            ' A changed region or cycle rebuilds every system and its page; any other accepted
            ' change only recalculates the existing systems.
            If SecondRegion <> _activeDocument.Properties.SecondRegion OrElse Cycle <> _activeDocument.Properties.Cycle Then
                _systemC1DockingTab.BeginUpdate()


                ' Switches the ribbon to pipe view before the pages are torn down.
                _pipeViewRibbonToggleButton.Pressed = True : _wireViewRibbonToggleButton.Pressed = False : _powerWiringViewRibbonToggleButton.Pressed = False
                PipeViewRibbonButtonClickProc(sender, e)

                For Each system As TubingSystem In _activeDocument.TubingSystems
                    system.SdoPage.Dispose()
                Next

                _activeDocument.TubingSystems.Clear()

                _activeSystem.SdoPage.Dispose()
                _activeSystem = Nothing
                _sdoActivePage = Nothing

                ' Clearing the tabs would raise tab-change events for systems that are being
                ' removed, so these are suppressed.
                _disableTabChangeEvent = True
                _systemC1DockingTab.TabPages.Clear()
                _disableTabChangeEvent = False

                ' Rebuilds the system tabs and pages from the document; the code below expects
                ' _activeSystem to be available again after this call.
                RefreshSystemTabAndSdoPages(False)

                ' An operation mode of 0 is replaced with EXC_COOLING.
                If _activeSystem IsNot Nothing AndAlso _activeSystem.OperationMode = 0 Then
                    _activeSystem.OperationMode = OperationModeKeys.EXC_COOLING
                End If

                ConsistencyAllCCAdrs()

                _systemC1DockingTab.EndUpdate()
            Else
                For Each system As TubingSystem In _activeDocument.TubingSystems
                    system.Calculation()
                Next
            End If


            CreateFloors()
            CreateRoomLords()

            _activeSystem.Drawing.RefreshInformationLayer(False, False)

            ' Each system's result is refreshed first, then the error check runs across the whole
            ' TubingSystems collection.
            For Each system As TubingSystem In _activeDocument.TubingSystems
                system.ErrorCheckClass.RefreshSystemResult(False)
                ' The unit view is redrawn only when the dialog reports changed top-view settings
                ' and top view is switched on.
                If fileProperty_Project_dialog.ChangedTopViewSettings AndAlso _activeDocument.Properties.ShowTopView Then
                    _sdoWrapper.ChangedUnitView(system)
                End If
            Next

            _activeDocument.TubingSystems.ErrorCheck()
            RefreshSystemInformation(True)
            ReloadErrorList()
            _sdoActivePage.Draw()
            SetLimitOverVisible()

            RefreshAppMenu()
            _sdoWrapper.printSelectedUnitInfos(Nothing)
            ' Background items are disposed before the collection is cleared.
            _activeDocument.BackGroundCollection.DisposeItems()
            _activeDocument.BackGroundCollection.Clear()

            ribbonIconControl(_activeSystem.OperationMode)


        End If
        ' The dialog is disposed whether it returned OK or not.
        fileProperty_Project_dialog.Dispose()

    End Sub
#End Region

#Region " Members / Property "

#Region "Boolean Control"
#End Region

#End Region

End Class
