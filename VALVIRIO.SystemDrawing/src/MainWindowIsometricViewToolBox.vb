' Runs the tool-box form that sits beside an isometric drawing page. It fills the system and floor
' lists and keeps the view, label, legend, output and paper settings of the selected system-floor
' entry in step with the page. It also exports the drawing to DXF or DWG. Picking a system refills
' the floor list, and the floor handler then fetches or creates the entry in IsometricDatas,
' rebuilds the page and copies the entry's settings into the controls through LoadData. Most other
' handlers write one control's value into the page's ActiveItem and ask the page to redraw, while
' code-driven updates are fenced off by detaching the handler set kept in AddEventHandler.
Imports VALVIRIO.SystemDrawing.Model

Imports MultiLanguageUtility


''' <summary>
''' Form hosted inside another control rather than as its own window; RefreshToolBox fills the lists
''' only once IsometricDatas and its Document are set.
''' </summary>
Public Class MainWindowIsometricViewToolBox

#Region "Member Variables and Properties"
    ''' <summary>
    ''' Variable to hold Isometric Page object
    ''' </summary>
    Public _isometricPage As IsometricDrawingPage = Nothing

    ''' <summary>
    ''' Flag to indicate that the drawing has been modified
    ''' </summary>
    Public IsChanged As Boolean = False

    ''' <summary>
    ''' Per-system, per-floor settings. The floor handler, the export default path, the item count
    ''' and the selection drop-down all read it without a null check, so it has to be assigned
    ''' before a floor gets selected.
    ''' </summary>
    Private _IsometricDatas As IsometricDataCollection = Nothing
    Public Property IsometricDatas() As IsometricDataCollection
        Get
            Return _IsometricDatas
        End Get
        Set(ByVal value As IsometricDataCollection)
            _IsometricDatas = value
        End Set
    End Property

    ''' <summary>
    ''' Maps each localized theme label shown in _themeComboBox to the render mode stored on the
    ''' entry; LoadData searches it backwards to turn a stored mode into a label.
    ''' </summary>
    Private _renderDic As Dictionary(Of String, IsometricDrawingPage.RenderMode)
    ''' <summary>
    ''' Same label-to-value mapping for the paper orientation list; the value is written to the
    ''' entry only while output preview is on.
    ''' </summary>
    Private _paperOrientationDic As Dictionary(Of String, IsometricDrawingPage.PaperOrientationKeys)  'V-1.5
    ''' <summary>
    ''' Shared by the legend list and the project/system details list: both show the same labels,
    ''' and the clash handling steps through its values to move one list off the other's position.
    ''' </summary>
    Private _positionDic As Dictionary(Of String, IsometricDrawingPage.PositionKeys)
    ''' <summary>
    ''' Re-entry guard for the two position handlers: while one of them changes the other list, the
    ''' SelectedIndexChanged raised there sees True and returns without doing anything.
    ''' </summary>
    Private _isSet As Boolean


#End Region


#Region "Methods"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="parentControl">parent control</param>
    ''' <param name="page">drawing page</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal parentControl As Control, ByVal page As IsometricDrawingPage)
        InitializeComponent()
        ' TopLevel must be False before Parent is set, because a top-level form cannot be added to
        ' another control; Dock then makes it fill the host.
        Me.TopLevel = False
        Me.Parent = parentControl
        Me.Dock = DockStyle.Fill
        Me._isometricPage = page
        ' The page stays disabled until RefreshIsometricPage succeeds for a selected entry.
        Me._isometricPage.Enabled(False)

        Me._selectedItemDropDownList.TextDetached = True


        ' Initialize window
        InitializeToolBox()

        ' 3Dデータを開くためのボタンを非表示にする。
        Me.Button12.Visible = False

    End Sub

    ''' <summary>
    ''' Any system change rebuilds the floor list, which selects its first entry and so runs the
    ''' floor handler in turn.
    ''' </summary>
    Private Sub _systemComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RefreshFloor()

    End Sub

    ''' <summary>
    ''' Main path for switching entries: looks up the settings for the selected system and floor,
    ''' creates them on first use, rebuilds the page, then mirrors the settings into the controls.
    ''' </summary>
    Private Sub _floorComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim item As TubingSystem = TryCast(_systemComboBox.SelectedItem, TubingSystem)
        ' The first floor entry is a plain label string, so TryCast gives Nothing for it and the
        ' entry is looked up by the system with no floor.
        Dim floor As Floor = TryCast(_floorComboBox.SelectedItem, Floor)

        Dim d As IsometricData = _
            IsometricDatas.GetItem(item, floor)

        ' Nothing here means this system-floor pair has not been used yet; Add creates the entry,
        ' and its result is used in place of the missing one.
        If d Is Nothing Then
            d = IsometricDatas.Add(item, floor)
        End If


        ' Refresh Isometric Page
        RefreshIsometricPage(d, False)

        ' Load Data
        LoadData(d)
        ' The count and the output check boxes are refreshed after LoadData because LoadData has
        ' just overwritten the include-in-output state.
        RefreshSelectedItemCount()
        SetIncludeInOutputCheckBox()

        ' Refresh MaxElevation...
        If Not _isometricPage Is Nothing Then
            _isometricPage.SetMaxElevation()
        End If
        ' When MaxElevation is 0 the spacing slider is locked and reset to 100; setting Value in
        ' code does not raise Scroll, so nothing is saved to the entry by this reset.
        If _isometricPage.MaxElevation <> 0 Then
            _floorSpacingTrackBar.Enabled = True
        Else
            _floorSpacingTrackBar.Enabled = False
            _floorSpacingTrackBar.Value = 100
        End If

    End Sub

    ''' <summary>
    ''' Adjust the distance of each isometric page for each floor.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>V-1.5</remarks>
    Private Sub _floorSpacingTrackBar_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Writes the slider value to the active entry, then repositions the page without a full
        ' rebuild; Update repaints at once, so each step of a drag is shown.
        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then
                ' Save Data
                _isometricPage.ActiveItem.FloorSpancing = _floorSpacingTrackBar.Value

                ' Refresh Isometric Page
                ChangePositionIsometricPage()

                _isometricPage.DrawingPage.Update()
            End If
        End If

    End Sub

#Region "IsometricViews"

    ''' <summary>
    ''' Each view button takes the same three steps: set the view angles, mark the page for repaint,
    ''' then have SaveIsometricView record the view on the active entry.
    ''' </summary>
    Private Sub _resetViewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _resetViewButton.Click

        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then
                ' Default View
                _isometricPage.SetView(0, 45, 45)
                _isometricPage.DrawingPage.Invalidate()
                _isometricPage.SaveIsometricView(_isometricPage.ActiveItem)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The preset views differ only in the last two SetView arguments; nothing is done when no
    ''' entry is active.
    ''' </summary>
    Private Sub _viewTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _viewTop.Click

        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then
                _isometricPage.SetView(0, 135, -45)
                _isometricPage.DrawingPage.Invalidate()
                _isometricPage.SaveIsometricView(_isometricPage.ActiveItem)
            End If
        End If
    End Sub

    Private Sub _viewRightButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _viewRightButton.Click

        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then
                _isometricPage.SetView(0, 135, 45)
                _isometricPage.DrawingPage.Invalidate()
                _isometricPage.SaveIsometricView(_isometricPage.ActiveItem)
            End If
        End If
    End Sub

    Private Sub _viewLeftButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _viewLeftButton.Click

        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then
                _isometricPage.SetView(0, 45, -45)
                _isometricPage.DrawingPage.Invalidate()
                _isometricPage.SaveIsometricView(_isometricPage.ActiveItem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes the same arguments as the reset button, so both buttons give the same view.
    ''' </summary>
    Private Sub _viewDownButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _viewDownButton.Click


        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then
                _isometricPage.SetView(0, 45, 45)
                _isometricPage.DrawingPage.Invalidate()
                _isometricPage.SaveIsometricView(_isometricPage.ActiveItem)
            End If
        End If
    End Sub

#End Region

#Region "View Options"
    ''' <summary>
    '''  Adjust the height of each isometric page for each floor. 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>V-1.5</remarks>
    Private Sub _viewOptionsTextLocationHeightTrackBar_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' GetTextLocationHeight folds the Above/Below choice into the sign, so a slider at 40 with
        ' Below checked sends -40; Invalidate followed by Update repaints during the drag.
        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then
                'Change Location Height of the labels
                _isometricPage.TextLocationChange(GetTextLocationHeight)
                _isometricPage.DrawingPage.Invalidate()
                _isometricPage.DrawingPage.Update()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the Above button is wired. Its CheckedChanged also runs when another button clears it,
    ''' and then Checked is False and IsAbove becomes False.
    ''' </summary>
    Private Sub _viewOptionsAboveRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then
                _isometricPage.ActiveItem.IsAbove = _viewOptionsAboveRadioButton.Checked
                ' The slider value is stored unsigned while the page gets the signed value;
                ' LoadData reads the height back through Math.Abs and takes the side from IsAbove.
                _isometricPage.ActiveItem.TextLocationHeight = _viewOptionsTextLocationHeightTrackBar.Value
                'Change Location Height of the labels
                _isometricPage.TextLocationChange(GetTextLocationHeight)
                _isometricPage.DrawingPage.Invalidate()
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The selected label is always a key of _renderDic, because the list was filled from that
    ''' dictionary's keys; ChangeThema then applies the mode to the page.
    ''' </summary>
    Private Sub _themeComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then
                _isometricPage.ActiveItem.Thema = _renderDic(_themeComboBox.SelectedItem.ToString)
                _isometricPage.ChangeThema()
                _isometricPage.DrawingPage.Invalidate()
            End If
        End If

    End Sub


#Region "Hide Options"

    ''' <summary>
    ''' Each of the three visibility boxes sets one flag on the active entry and then calls the
    ''' shared ChangeVisible before queuing a repaint.
    ''' </summary>
    Private Sub _viewOptionsPipingComponentModelsCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then

                _isometricPage.ActiveItem.PipingComponentModelsVisible = _viewOptionsPipingComponentModelsCheckBox.Checked
                'Change visible of the modules
                _isometricPage.ActiveItem.PipingComponentModelsVisible = _isometricPage.ActiveItem.PipingComponentModelsVisible
                _isometricPage.ChangeVisible()
                _isometricPage.DrawingPage.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the piping component box, for the diameter flag.
    ''' </summary>
    Private Sub _viewOptionDiametersCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then

                _isometricPage.ActiveItem.DiametersVisible = _viewOptionDiametersCheckBox.Checked
                'Change visible of the modules
                _isometricPage.ActiveItem.DiametersVisible = _isometricPage.ActiveItem.DiametersVisible
                _isometricPage.ChangeVisible()
                _isometricPage.DrawingPage.Invalidate()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same pattern again, for the indoor/outdoor model flag.
    ''' </summary>
    Private Sub _viewOptionsIndoorOutdoorModelsCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then

                _isometricPage.ActiveItem.IndoorOutDoorModelsVisible = _viewOptionsIndoorOutdoorModelsCheckBox.Checked
                'Change visible of the modules
                _isometricPage.ActiveItem.IndoorOutDoorModelsVisible = _isometricPage.ActiveItem.IndoorOutDoorModelsVisible
                _isometricPage.ChangeVisible()
                _isometricPage.DrawingPage.Invalidate()
            End If
        End If
    End Sub

#End Region

#End Region

#Region "Change transparent.  "
    ''' <summary>
    ''' Change the transparent flag.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>V-1.5</remarks>
    Private Sub _viewOptionsTransparentCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Stores the flag, then ChangeTranspancy applies it to the labels before the repaint is
        ' queued.
        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then

                _isometricPage.ActiveItem.IsTextTransparent = _viewOptionsTransparentCheckBox.Checked
                'Change transparent of the labels
                _isometricPage.ActiveItem.IsTextTransparent = _isometricPage.ActiveItem.IsTextTransparent
                _isometricPage.ChangeTranspancy()
                _isometricPage.DrawingPage.Invalidate()
            End If
        End If
    End Sub

#End Region

#Region "Change Position of the Legend and/or the Project/System Details.  "
    ''' <summary>
    ''' Change Position of the Legend
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>V-1.5</remarks>
    Private Sub _legendComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' On a clash with the details list, the details list moves to the next position value, or
        ' to its first entry if the enum defines no next value. For example, both lists on the
        ' label mapped to 1 move the details to the label mapped to 2, while both on 3 send the
        ' details to index 0 unless the enum defines 4.
        Dim ktmp As IsometricDrawingPage.PositionKeys
        ' The guard is raised before the other list is touched, so the SelectedIndexChanged raised
        ' by that change returns at once instead of moving the legend in turn.
        If _isSet = False Then
            _isSet = True
            If Not _isometricPage Is Nothing Then
                If Not _isometricPage.ActiveItem Is Nothing Then

                    If _legendComboBox.SelectedItem.ToString = _projectSystemDetailsComboBox.SelectedItem.ToString Then
                        ktmp = _positionDic(_projectSystemDetailsComboBox.SelectedItem.ToString)
                        ' Enum.IsDefined keeps the shift to a real position value.
                        If [Enum].IsDefined(GetType(IsometricDrawingPage.PositionKeys), ktmp + 1) Then 'In the case of getting the same value in the Legend comboBox, the values of the both controls are changed. 
                            ktmp = ktmp + 1
                            ' Reverse lookup: selects in the other list the label whose value
                            ' equals ktmp; if several labels shared that value, the last one found
                            ' would win.
                            For Each key As String In _positionDic.Keys
                                If _positionDic(key).Equals(ktmp) Then
                                    _projectSystemDetailsComboBox.SelectedItem = key
                                End If
                            Next key
                        Else
                            _projectSystemDetailsComboBox.SelectedIndex = 0
                        End If
                    End If

                    'Save Data
                    _isometricPage.ActiveItem.LegendPosition = _positionDic(_legendComboBox.SelectedItem.ToString)
                    ' Both positions are saved, since the details position may have just been
                    ' moved; ShapeOrbiting then lays the page out again and Refresh repaints
                    ' immediately.
                    _isometricPage.ActiveItem.SystemDetailPosition = _positionDic(_projectSystemDetailsComboBox.SelectedItem.ToString)
                    'Change position of the labels
                    _isometricPage.ShapeOrbiting(_isometricPage.DrawingPage)
                    _isometricPage.DrawingPage.Refresh()
                End If
            End If

            ' Cleared only on the path that raised it, so a nested call never lowers the guard
            ' early.
            _isSet = False
        End If
    End Sub

    ''' <summary>
    ''' Change Position of the Project/System Details.  
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>V-1.5</remarks>
    Private Sub _projectSystemDetailsComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Mirror of the legend handler with the roles swapped: on a clash it is the legend list
        ' that moves to the next position or to index 0.
        Dim ktmp As IsometricDrawingPage.PositionKeys
        If _isSet = False Then
            _isSet = True
            If Not _isometricPage Is Nothing Then
                If Not _isometricPage.ActiveItem Is Nothing Then

                    If _legendComboBox.SelectedItem.ToString = _projectSystemDetailsComboBox.SelectedItem.ToString Then
                        ktmp = _positionDic(_legendComboBox.SelectedItem.ToString)
                        If [Enum].IsDefined(GetType(IsometricDrawingPage.PositionKeys), ktmp + 1) Then 'In the case of getting the same value in the Legend comboBox, the values of the both controls are changed. 
                            ktmp = ktmp + 1
                            For Each key As String In _positionDic.Keys
                                If _positionDic(key).Equals(ktmp) Then
                                    ' Setting SelectedItem raises the legend list's
                                    ' SelectedIndexChanged, which returns at once because _isSet
                                    ' is True.
                                    _legendComboBox.SelectedItem = key
                                End If
                            Next key
                        Else
                            _legendComboBox.SelectedIndex = 0
                        End If
                    End If
                    'Save Data
                    _isometricPage.ActiveItem.LegendPosition = _positionDic(_legendComboBox.SelectedItem.ToString)
                    _isometricPage.ActiveItem.SystemDetailPosition = _positionDic(_projectSystemDetailsComboBox.SelectedItem.ToString)
                    'Change position of the labels
                    _isometricPage.ShapeOrbiting(_isometricPage.DrawingPage)
                    _isometricPage.DrawingPage.Refresh()
                End If
            End If

            _isSet = False
        End If
    End Sub

#End Region

#Region "Change diagram fonts size.  "
    ''' <summary>
    ''' to change the diagram its fonts size.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>V-1.5</remarks>
    Private Sub _diagramLabelsRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _diagramLabelsNormalRadioButton.CheckedChanged, _diagramLabelsSmallRadioButton.CheckedChanged, _diagramLabelsVerySmallRadioButton.CheckedChanged, _legendDetailsNormalRadioButton.CheckedChanged, _legendDetailsSmallRadioButton.CheckedChanged, _legendDetailsVerySmallRadioButton.CheckedChanged

        ' One handler serves six radio buttons. CheckedChanged fires for the button being cleared
        ' as well as for the one being set, and the Checked test keeps only the second, so each
        ' choice is applied once.
        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then
                If CType(sender, RadioButton).Checked Then
                    If Not _isometricPage Is Nothing Then

                        ' The sender decides which property changes: the three diagram buttons set
                        ' DiagramLabelsSize, the three legend buttons LegendDetailsSize, each to
                        ' Normal, Small or VerySmall.
                        If (sender Is _diagramLabelsNormalRadioButton) Then
                            _isometricPage.ActiveItem.DiagramLabelsSize = IsometricDrawingPage.TextSizeKeys.Normal
                        ElseIf sender Is _diagramLabelsSmallRadioButton Then
                            _isometricPage.ActiveItem.DiagramLabelsSize = IsometricDrawingPage.TextSizeKeys.Small
                        ElseIf sender Is _diagramLabelsVerySmallRadioButton Then
                            _isometricPage.ActiveItem.DiagramLabelsSize = IsometricDrawingPage.TextSizeKeys.VerySmall
                        ElseIf sender Is _legendDetailsNormalRadioButton Then
                            _isometricPage.ActiveItem.LegendDetailsSize = IsometricDrawingPage.TextSizeKeys.Normal
                        ElseIf sender Is _legendDetailsSmallRadioButton Then
                            _isometricPage.ActiveItem.LegendDetailsSize = IsometricDrawingPage.TextSizeKeys.Small
                        ElseIf sender Is _legendDetailsVerySmallRadioButton Then
                            _isometricPage.ActiveItem.LegendDetailsSize = IsometricDrawingPage.TextSizeKeys.VerySmall
                        End If

                        'Change font size of the labels
                        _isometricPage.SetTextSize()
                        ' SetTextSize applies the new size and Refresh repaints immediately.
                        _isometricPage.DrawingPage.Refresh()

                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "Show or hide the Legend/Details table.  "
    ''' <summary>
    ''' Show or hide the Legend/Details table.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>V-1.5</remarks>
    Private Sub _includeInOutputCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _includeInOutputCheckBox.CheckedChanged

        ' Stores the include flag on the active entry and updates the drop-down count, which
        ' depends on every entry's flag.
        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then

                'Show or hide Legend/Details Table!
                If _includeInOutputCheckBox.Checked Then
                    _isometricPage.ActiveItem.IncludeInOutput = True
                Else
                    _isometricPage.ActiveItem.IncludeInOutput = False
                End If

                ' Refresh SelectedItem Counter
                RefreshSelectedItemCount()

            End If
        End If
        ' Runs outside the checks, so the preview box follows this box even with no active entry;
        ' unchecking here also unchecks preview, which runs that box's own handler.
        SetIncludeInOutputCheckBox()

    End Sub
#End Region

#Region "Preview the system diagram and the legend and a table containing the system data."
    ''' <summary>
    ''' Preview the system diagram and the legend and a table containing the system data.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>V-1.5</remarks>
    Private Sub _outputPreviewCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _outputPreviewCheckBox.CheckedChanged

        ' The preview state affects both the paper size and the text size, so both are recomputed
        ' before the repaint.
        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then

                'Show or hide Legend/Details Table!
                _isometricPage.ActiveItem.OutputPreview = _outputPreviewCheckBox.Checked

                ' Check Paper Orientation
                _isometricPage.SetPaperOrientationSize()

                ' Change font size of the labels
                _isometricPage.SetTextSize()
                _isometricPage.DrawingPage.Refresh()

            End If
        End If
        ' Enables or disables the paper list and the two size groups to match the new preview
        ' state.
        SetOutputPreviewCheckBox()

    End Sub

    ''' <summary>
    ''' Orientation is written to the entry only while preview is checked; a selection change made
    ''' while preview is off is ignored here.
    ''' </summary>
    Private Sub _paperOrientationComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _paperOrientationComboBox.SelectedIndexChanged
        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then
                If _outputPreviewCheckBox.Checked Then
                    If Not _isometricPage Is Nothing Then
                        _isometricPage.ActiveItem.PaperOrientationKey = _paperOrientationDic(_paperOrientationComboBox.SelectedItem.ToString)
                        ' Check Paper Orientation
                        _isometricPage.SetPaperOrientationSize()
                    End If
                End If
            End If
        End If

    End Sub

#End Region

#Region "Export AutoCad DXF file"
    ''' <summary>
    ''' Asks for a DXF or DWG target and runs the export options dialog, then rebuilds the active
    ''' entry in black for output and saves it, and afterwards rebuilds the normal view and shows
    ''' the page again.
    ''' </summary>
    Private Sub _AutoCadDXFExportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _AutoCadDXFExportButton.Click

        'Export File Name of Isometric
        If Not _isometricPage Is Nothing Then
            If Not _isometricPage.ActiveItem Is Nothing Then

                Dim fn As String = _isometricPage.ActiveItem.FileName
                Dim format As Belnedex.Win.Drawing.DrawingPage.FileFormats
                ' With no stored file name, the default save path supplies only the starting
                ' folder; the name box still gets the stored name, which may be empty.
                If fn Is Nothing OrElse fn.Length = 0 Then
                    fn = IsometricDatas.Document.AppConfig.DefaultSavePath
                End If

                ' Initialize save file dialog
                Dim sfd As New SaveFileDialog()
                sfd.InitialDirectory = IO.Path.GetDirectoryName(fn)
                sfd.FileName = IO.Path.GetFileName(_isometricPage.ActiveItem.FileName)
                sfd.Filter = "DXF File(*.dxf)|*.dxf|DWG File (*.dwg)|*.dwg"
                ' The extension test is case-sensitive: "plan.dwg" preselects filter 2 (DWG),
                ' while "plan.DWG" or an empty name falls to filter 1 (DXF).
                If IO.Path.GetExtension(sfd.FileName) = ".dwg" Then
                    sfd.FilterIndex = 2
                Else
                    sfd.FilterIndex = 1
                End If

                ' Show file save dialog
                If sfd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' The chosen name is stored on the entry at once, before the options dialog,
                    ' so it stays even if the export is then cancelled.
                    fn = sfd.FileName
                    _isometricPage.ActiveItem.FileName = fn
                Else
                    fn = ""
                End If
                ' FilterIndex is read after the dialog closes, so the format follows the filter
                ' the user last picked, not the extension typed into the name.
                If sfd.FilterIndex = 1 Then
                    format = Belnedex.Win.Drawing.DrawingPage.FileFormats.DXF
                ElseIf sfd.FilterIndex = 2 Then
                    format = Belnedex.Win.Drawing.DrawingPage.FileFormats.DWG
                End If
                sfd.Dispose()
                sfd = Nothing

                ' If we have a filename to save then set it and save it
                If fn.Length > 0 Then
                    ' Load para
                    Dim dlg As New AutoCad3DExportDialog(_isometricPage.ActiveItem)
                    ' Cancelling the options dialog skips the whole export, and the dialog is
                    ' still disposed below.
                    If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                        ' Hide page 
                        _isometricPage.DrawingPage.Visible = False

                        ' Set only after Save returns, so the success message appears only for a
                        ' completed save; an error from the rebuild or the save is shown with the
                        ' form's title.
                        Dim saved As Boolean = False
                        ' A rebuild or save error is reported but does not skip restoring the page.
                        Try
                            ' Refresh Isometric Page
                            RefreshIsometricPageForAutoCad(_isometricPage.ActiveItem)
                            _isometricPage.DrawingPage.ZoomFitPage()

                            ' Save file
                            _isometricPage.Save(fn, format)
                            saved = True
                        Catch ex As Exception
                            MessageBox.Show(Me, ex.Message, Me.Text)
                        End Try

                        ' Refresh Isometric Page
                        RefreshIsometricPage(_isometricPage.ActiveItem, False)

                        ' Show page
                        _isometricPage.DrawingPage.Visible = True

                        ' The normal white rebuild and the visible page are restored before the
                        ' message, so the restored drawing is behind it, and this also happens
                        ' after an error.
                        If saved Then
                            ' Message for success in export.
                            MessageBox.Show(getString("D0002M0004"), _
                                            Application.ProductName, _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Information)
                        End If

                    End If
                    dlg.Dispose()
                Else
                    ' Reached when the file dialog was cancelled; the page and the entry's file
                    ' name are left as they were.
                    Return
                End If
            End If
        End If

    End Sub

#End Region

    ''' <summary>
    ''' The drop-down form is the selection dialog; it receives the current collection on every
    ''' opening, so entries created since the last opening are listed too.
    ''' </summary>
    Private Sub _selectedItemDropDownList_BeforeDropDownOpen(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles _selectedItemDropDownList.BeforeDropDownOpen
        Dim f1 As IsometricSelectItemDialog
        f1 = DirectCast(Me._selectedItemDropDownList.DropDownForm, IsometricSelectItemDialog)

        f1._items = Me.IsometricDatas

        f1.LoadData()
    End Sub

    ''' <summary>
    ''' SaveData writes the dialog's choices back into the entries; the active entry's include flag
    ''' may have changed, so the check box is synced, and that also runs the box's own handler.
    ''' </summary>
    Private Sub _selectedItemDropDownList_DropDownClosed(ByVal sender As Object, ByVal e As C1.Win.C1Input.DropDownClosedEventArgs) Handles _selectedItemDropDownList.DropDownClosed

        Dim f1 As IsometricSelectItemDialog = DirectCast(_selectedItemDropDownList.DropDownForm, IsometricSelectItemDialog)

        f1.SaveData()

        ' SAVEと勘違いさせないように、IncludeInOutput チェックボックスリフレッシュ
        If _isometricPage.ActiveItem IsNot Nothing Then
            _includeInOutputCheckBox.Checked = _isometricPage.ActiveItem.IncludeInOutput
        End If

        ' Refresh SelectedItem Counter
        RefreshSelectedItemCount()
        SetIncludeInOutputCheckBox()

    End Sub

    ''' <summary>
    ''' Rebuilds the system list from the document; Items.Clear resets the selection, so the
    ''' selection set below counts as a change and starts the system-floor-page chain.
    ''' </summary>
    Public Sub RefreshToolBox()

        _systemComboBox.Items.Clear()

        If Not _IsometricDatas Is Nothing AndAlso Not _IsometricDatas.Document Is Nothing Then
            For Each sys As TubingSystem In _IsometricDatas.Document.TubingSystems
                ' SystemがCentralControls、Ventilators、ERV以外の場合
                If Not sys.Text = "Central Controls" AndAlso Not sys.Text = "Ventilators" AndAlso Not sys.Text = "ERV" Then
                    _systemComboBox.Items.Add(sys)
                End If
            Next
            ' The document's active system is preferred; when it was filtered out or is not in the
            ' list, the first listed system is used.
            If _systemComboBox.Items.Contains(_IsometricDatas.Document.TubingSystems.ActiveSystem) Then
                _systemComboBox.SelectedItem = _IsometricDatas.Document.TubingSystems.ActiveSystem
            Else
                _systemComboBox.SelectedIndex = 0
            End If
        End If


    End Sub

    ''' <summary>
    ''' Runs once from the constructor before AddEventHandler, so the default selections made here
    ''' do not reach the page through the detached handlers; handlers bound with Handles clauses
    ''' still run.
    ''' </summary>
    Private Sub InitializeToolBox()

        ' Initialize View Options
        _viewOptionsAboveRadioButton.Checked = True
        _viewOptionsTextLocationHeightTrackBar.Value = 100 'V-1.5

        ' Initialize View Options
        _viewOptionsTransparentCheckBox.Checked = True

        ' Initialize Theme combo-box
        _renderDic = New Dictionary(Of String, IsometricDrawingPage.RenderMode)
        ' Keys are localized labels, so two equal translations would make Add throw; the list
        ' shows the labels in the dictionary's enumeration order.
        _renderDic.Add(getString("D0076F0026"), 3) 'Rendered
        _renderDic.Add(getString("D0076F0027"), 5) 'WireFrame
        _renderDic.Add(getString("D0076F0028"), 1) 'Hidden

        _themeComboBox.Items.Clear()
        For Each key As String In _renderDic.Keys
            _themeComboBox.Items.Add(key)
        Next key
        _themeComboBox.SelectedIndex = 0


        ' Initialize Position of the legend combo-box
        _positionDic = New Dictionary(Of String, IsometricDrawingPage.PositionKeys)
        ' The same four labels feed both position lists, so a label selected in one list is always
        ' present in the other.
        _positionDic.Add(getString("D0076F0020"), 0) 'Top Left
        _positionDic.Add(getString("D0076F0021"), 1) 'Bottom Left
        _positionDic.Add(getString("D0076F0022"), 2) 'Top Right
        _positionDic.Add(getString("D0076F0023"), 3) 'Bottom Right

        'Set legend comboBox
        _legendComboBox.Items.Clear()
        For Each key As String In _positionDic.Keys
            _legendComboBox.Items.Add(key)
        Next key
        _legendComboBox.SelectedIndex = 0

        'Set project/system comboBox
        _projectSystemDetailsComboBox.Items.Clear()
        For Each key As String In _positionDic.Keys
            _projectSystemDetailsComboBox.Items.Add(key)
        Next key
        ' Legend starts at index 0 and details at index 1, so the two lists begin on different
        ' positions.
        _projectSystemDetailsComboBox.SelectedIndex = 1

        'Initialize PaperOrientation combo-box
        _paperOrientationDic = New Dictionary(Of String, IsometricDrawingPage.PaperOrientationKeys)
        'V-1.5
        _paperOrientationDic.Add(getString("D0076F0024"), 0) 'Landscape
        _paperOrientationDic.Add(getString("D0076F0025"), 1) 'Portrait
        ' Filled from the dictionary keys, so every selectable label can be looked up again in
        ' _paperOrientationDic.
        _paperOrientationComboBox.Items.Clear()
        For Each key As String In _paperOrientationDic.Keys
            _paperOrientationComboBox.Items.Add(key)
        Next key
        'V-1.5
        _paperOrientationComboBox.SelectedIndex = 0

        ' Initialize all controls
        InitializeWindow(Me)

        ' Add EventHandler
        AddEventHandler()

    End Sub

    ''' <summary>
    ''' Walks the control tree depth-first. Each control with a non-empty Tag gets the resource
    ''' string named by that Tag as its Text, including the Nothing that getString returns for a
    ''' missing resource.
    ''' </summary>
    Private Sub InitializeWindow(ByVal ctr As Control)

        Dim i As System.Collections.IEnumerator
        Dim tmp As Control

        ' Initialize window text
        If Not ctr.Tag Is Nothing AndAlso ctr.Tag.ToString.Length > 0 Then
            ctr.Text = getString(ctr.Tag.ToString)
        End If

        ' Initialize Child control
        i = ctr.Controls.GetEnumerator()
        While (i.MoveNext())

            tmp = CType(i.Current, Control)
            InitializeWindow(tmp)

        End While

    End Sub

    ''' <summary>
    ''' Copies an entry's stored settings into the controls with the AddEventHandler set detached,
    ''' so these assignments neither write back nor redraw. Controls bound with Handles clauses are
    ''' not detached, so their handlers do run here.
    ''' </summary>
    Private Sub LoadData(ByVal item As IsometricData)

        ' Change Flag
        RemoveEventHandler()

        If Not item Is Nothing Then

            ' An entry whose system has neither outdoor nor indoor units leaves the tool box
            ' disabled, the same as a Nothing entry.
            If item.TubingSystem.OutdoorUnits.Count > 0 OrElse item.TubingSystem.IndoorUnits.Count > 0 Then

                ' SetEnabled(True) also checks the include box; the stored value replaces it a few
                ' lines down.
                SetEnabled(True)

                ' Load the data. 

                _floorSpacingTrackBar.Value = item.FloorSpancing
                'hide
                _viewOptionsPipingComponentModelsCheckBox.Checked = item.PipingComponentModelsVisible
                _viewOptionDiametersCheckBox.Checked = item.DiametersVisible
                _viewOptionsIndoorOutdoorModelsCheckBox.Checked = item.IndoorOutDoorModelsVisible

                _viewOptionsTransparentCheckBox.Checked = item.IsTextTransparent 'V-1.5

                If item.IsAbove Then
                    _viewOptionsAboveRadioButton.Checked = True
                Else
                    _viewOptionsBelowRadioButton.Checked = True
                End If

                ' Math.Abs drops any sign stored with the height; for example a stored -40 shows
                ' 40, and Below is chosen from IsAbove.
                _viewOptionsTextLocationHeightTrackBar.Value = Math.Abs(item.TextLocationHeight)
                'Theme
                Dim key As String = ""
                For Each k As String In _renderDic.Keys
                    If item.Thema = _renderDic(k) Then
                        key = k
                    End If
                Next k
                _themeComboBox.SelectedItem = key
                'Legend
                Dim keyLeg As String = ""
                Dim keyProject As String = ""
                ' One pass finds the labels for both the legend position and the details position.
                For Each k As String In _positionDic.Keys
                    If item.LegendPosition = _positionDic(k) Then
                        keyLeg = k
                    End If
                    If item.SystemDetailPosition = _positionDic(k) Then
                        keyProject = k
                    End If
                Next k
                _legendComboBox.SelectedItem = keyLeg
                'ProjectSystemDetail
                _projectSystemDetailsComboBox.SelectedItem = keyProject

                'Included In Output
                _includeInOutputCheckBox.Checked = item.IncludeInOutput

                'Output Preview
                _outputPreviewCheckBox.Checked = item.OutputPreview

                'PaperOrientation V-1.5
                Dim keyPaper As String = ""
                For Each k As String In _paperOrientationDic.Keys
                    If item.PaperOrientationKey = _paperOrientationDic(k) Then
                        keyPaper = k
                    End If
                Next k
                ' Paper orientation is restored by the same reverse lookup; with no match the
                ' empty string is assigned.
                _paperOrientationComboBox.SelectedItem = keyPaper

                'Diagram Labels
                Select Case item.DiagramLabelsSize
                    Case IsometricDrawingPage.TextSizeKeys.Normal
                        _diagramLabelsNormalRadioButton.Checked = True
                    Case IsometricDrawingPage.TextSizeKeys.Small
                        _diagramLabelsSmallRadioButton.Checked = True
                    Case IsometricDrawingPage.TextSizeKeys.VerySmall
                        _diagramLabelsVerySmallRadioButton.Checked = True
                End Select

                Select Case item.LegendDetailsSize
                    Case IsometricDrawingPage.TextSizeKeys.Normal
                        _legendDetailsNormalRadioButton.Checked = True
                    Case IsometricDrawingPage.TextSizeKeys.Small
                        _legendDetailsSmallRadioButton.Checked = True
                    Case IsometricDrawingPage.TextSizeKeys.VerySmall
                        _legendDetailsVerySmallRadioButton.Checked = True
                End Select

                ' Change Flag
                AddEventHandler()
                ' Re-attaches and returns so the disable path below does not run; each path
                ' re-attaches exactly once, which keeps handlers from being subscribed twice.
                Return
            End If
        End If

        SetEnabled(False)

        ' Change Flag
        AddEventHandler()

    End Sub

    ''' <summary>
    ''' Turns the whole tool box on or off. The include box is also checked or unchecked, and
    ''' because its handler is bound with Handles, that value is written to the active entry when
    ''' there is one.
    ''' </summary>
    Private Sub SetEnabled(ByVal enable As Boolean)

        _floorSpacingTrackBar.Enabled = enable
        _resetViewButton.Enabled = enable
        _viewTop.Enabled = enable
        _viewLeftButton.Enabled = enable
        _viewRightButton.Enabled = enable
        _viewDownButton.Enabled = enable
        _viewOptionsGroupBox.Enabled = enable

        _themeComboBox.Enabled = enable
        _legendComboBox.Enabled = enable
        _projectSystemDetailsComboBox.Enabled = enable

        ' DefaultでCheckedとする
        _includeInOutputCheckBox.Checked = enable
        ' 初期描画時にIncludeInOutput=Trueとしているのでデータがある場合はEnabled
        _includeInOutputCheckBox.Enabled = enable

        ' OutputPreview CheckBox
        _outputPreviewCheckBox.Enabled = enable

        ' These three controls are also driven by SetOutputPreviewCheckBox, and whichever of the
        ' two runs last decides their state.
        _paperOrientationComboBox.Enabled = enable
        _selectedItemDropDownList.Enabled = enable
        _DiagramGroupBox.Enabled = enable
        _legendDetailGroupBox.Enabled = enable
        _AutoCadDXFExportButton.Enabled = enable

    End Sub

    ''' <summary>
    ''' Preview is available only while the entry is included; unchecking include forces preview
    ''' off, and the chain ends by updating the controls that depend on preview.
    ''' </summary>
    Private Sub SetIncludeInOutputCheckBox()

        If _includeInOutputCheckBox.Checked Then

            'OutputPreview CheckBox
            _outputPreviewCheckBox.Enabled = True
        Else
            'OutputPreview CheckBox
            _outputPreviewCheckBox.Enabled = False
            _outputPreviewCheckBox.Checked = False
        End If
        SetOutputPreviewCheckBox()

    End Sub

    ''' <summary>
    ''' Paper orientation and both text size groups can be used only while preview is checked.
    ''' </summary>
    Private Sub SetOutputPreviewCheckBox()

        If _outputPreviewCheckBox.Checked Then

            'PaperOrientation V-1.5
            _paperOrientationComboBox.Enabled = True
            _DiagramGroupBox.Enabled = True
            _legendDetailGroupBox.Enabled = True
        Else
            'PaperOrientation V-1.5
            _paperOrientationComboBox.Enabled = False
            _DiagramGroupBox.Enabled = False
            _legendDetailGroupBox.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Attaches the handlers that LoadData silences. Each call must be balanced by one
    ''' RemoveEventHandler, because attaching twice would run a handler twice per event.
    ''' </summary>
    Private Sub AddEventHandler()
        AddHandler _systemComboBox.SelectedIndexChanged, AddressOf _systemComboBox_SelectedIndexChanged
        AddHandler _floorSpacingTrackBar.Scroll, AddressOf _floorSpacingTrackBar_Scroll
        AddHandler _viewOptionsTextLocationHeightTrackBar.Scroll, AddressOf _viewOptionsTextLocationHeightTrackBar_Scroll
        AddHandler _viewOptionsAboveRadioButton.CheckedChanged, AddressOf _viewOptionsAboveRadioButton_CheckedChanged
        AddHandler _themeComboBox.SelectedIndexChanged, AddressOf _themeComboBox_SelectedIndexChanged
        AddHandler _viewOptionsPipingComponentModelsCheckBox.CheckedChanged, AddressOf _viewOptionsPipingComponentModelsCheckBox_CheckedChanged
        AddHandler _viewOptionDiametersCheckBox.CheckedChanged, AddressOf _viewOptionDiametersCheckBox_CheckedChanged
        AddHandler _viewOptionsIndoorOutdoorModelsCheckBox.CheckedChanged, AddressOf _viewOptionsIndoorOutdoorModelsCheckBox_CheckedChanged
        AddHandler _viewOptionsTransparentCheckBox.CheckedChanged, AddressOf Me._viewOptionsTransparentCheckBox_CheckedChanged
        AddHandler _floorComboBox.SelectedIndexChanged, AddressOf Me._floorComboBox_SelectedIndexChanged
        AddHandler _legendComboBox.SelectedIndexChanged, AddressOf Me._legendComboBox_SelectedIndexChanged
        AddHandler _projectSystemDetailsComboBox.SelectedIndexChanged, AddressOf Me._projectSystemDetailsComboBox_SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Detaches the same set; RemoveHandler for a delegate that is not attached does nothing.
    ''' </summary>
    Private Sub RemoveEventHandler()
        RemoveHandler _systemComboBox.SelectedIndexChanged, AddressOf _systemComboBox_SelectedIndexChanged
        RemoveHandler _floorSpacingTrackBar.Scroll, AddressOf _floorSpacingTrackBar_Scroll
        RemoveHandler _viewOptionsTextLocationHeightTrackBar.Scroll, AddressOf _viewOptionsTextLocationHeightTrackBar_Scroll
        RemoveHandler _viewOptionsAboveRadioButton.CheckedChanged, AddressOf _viewOptionsAboveRadioButton_CheckedChanged
        RemoveHandler _themeComboBox.SelectedIndexChanged, AddressOf _themeComboBox_SelectedIndexChanged
        RemoveHandler _viewOptionsPipingComponentModelsCheckBox.CheckedChanged, AddressOf _viewOptionsPipingComponentModelsCheckBox_CheckedChanged
        RemoveHandler _viewOptionDiametersCheckBox.CheckedChanged, AddressOf _viewOptionDiametersCheckBox_CheckedChanged
        RemoveHandler _viewOptionsIndoorOutdoorModelsCheckBox.CheckedChanged, AddressOf _viewOptionsIndoorOutdoorModelsCheckBox_CheckedChanged
        RemoveHandler _viewOptionsTransparentCheckBox.CheckedChanged, AddressOf Me._viewOptionsTransparentCheckBox_CheckedChanged
        RemoveHandler _floorComboBox.SelectedIndexChanged, AddressOf Me._floorComboBox_SelectedIndexChanged
        RemoveHandler _legendComboBox.SelectedIndexChanged, AddressOf Me._legendComboBox_SelectedIndexChanged
        RemoveHandler _projectSystemDetailsComboBox.SelectedIndexChanged, AddressOf Me._projectSystemDetailsComboBox_SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' The first entry is always the localized label; real floors follow only when the system uses
    ''' the multiple-floor structure, so a single-floor system offers just that label.
    ''' </summary>
    Private Sub RefreshFloor()
        _floorComboBox.Items.Clear()
        _floorComboBox.Items.Add(getString("D0075F0001"))

        If Not _IsometricDatas Is Nothing AndAlso Not _IsometricDatas.Document Is Nothing AndAlso _systemComboBox.Items.Count > 0 AndAlso Not _systemComboBox.SelectedItem Is Nothing Then
            Dim item As TubingSystem = TryCast(_systemComboBox.SelectedItem, TubingSystem)
            If item.FloorStructure = GlobalModule.FloorStructureKey.Multiple Then
                For Each floor As Floor In item.Floors
                    _floorComboBox.Items.Add(floor)
                Next
            End If
        End If

        ' Clearing the list reset the selection, so this raises SelectedIndexChanged and runs the
        ' floor handler.
        _floorComboBox.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Get location height of the labels.
    ''' </summary>
    ''' <returns>location height of the labels.</returns>
    ''' <remarks>V-1.5</remarks>
    Private Function GetTextLocationHeight() As Integer
        ' Example: slider 60 gives 60 with Above and -60 with Below.
        Dim s As Integer
        s = _viewOptionsTextLocationHeightTrackBar.Value
        If _viewOptionsBelowRadioButton.Checked Then
            s = -1 * s
        End If
        Return s
    End Function

    ''' <summary>
    ''' Rebuilds the page for an entry on a white background. On success it saves the drawing to
    ''' temp.dxf in the page's temporary folder after deleting any earlier copy, opens that file
    ''' back into the page and clears IsChanged. On failure the page and the whole tool box are
    ''' disabled.
    ''' </summary>
    Private Sub RefreshIsometricPage(ByVal activeItem As IsometricData, ByVal isSaved As Boolean)

        ' Disabled drawing page
        _isometricPage.Enabled(False)

        ' Refresh Isometric Page
        If _isometricPage.RefreshPage(activeItem, isSaved, False, Color.White) Then
            Dim fn As String = System.IO.Path.Combine(_isometricPage.TemporaryFolderPath, "temp.dxf")
            If IO.File.Exists(fn) Then
                IO.File.Delete(fn)
            End If
            _isometricPage.DrawingPage.SaveFile(fn, Belnedex.Win.Drawing.DrawingPage.FileFormats.DXF, Belnedex.Win.Drawing.DrawingPage.FileVersions.AC2000, False)
            _isometricPage.OpenFile(fn)

            ' Enabled drawing page
            _isometricPage.Enabled(True)

            ' Chage Flag to change data
            IsChanged = False
        Else
            ' Disabled drawing page
            _isometricPage.Enabled(False)

            ' Disabled ToolBox
            SetEnabled(False)
        End If

    End Sub

    ''' <summary>
    ''' Same enable and disable handling as RefreshIsometricPage, but it only repositions the
    ''' existing drawing, with no temp-file round trip.
    ''' </summary>
    Private Sub ChangePositionIsometricPage()

        ' Disabled drawing page
        _isometricPage.Enabled(False)

        ' Refresh Isometric Page
        If _isometricPage.ChangePositionPage() Then
            ' Enabled drawing page
            _isometricPage.Enabled(True)

            ' Chage Flag to change data
            IsChanged = False

        Else
            ' Disabled drawing page
            _isometricPage.Enabled(False)

            ' Disabled ToolBox
            SetEnabled(False)

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the active item for export in black. For non-vertical text the label height is set
    ''' to 5 for the rebuild and then put back. Returns False when there are no outdoor units. An
    ''' exception is passed on to the caller after the height is put back.
    ''' </summary>
    Private Function RefreshIsometricPageForAutoCad(ByVal activeItem As IsometricData) As Boolean

        ' Stays False when the system has no outdoor units, because the rebuild is skipped.
        Dim s As Boolean = False
        ' Save CurText Location Height V-1.5
        Dim tmp As Integer = activeItem.TextLocationHeight

        Try

            If activeItem.TubingSystem.OutdoorUnits.Count > 0 Then

                ' Change as Text is Horizontal 
                If Not activeItem.TextOrientationOptions = IsometricDrawingPage.TextOrientationOptionKeys.LabelsFaceCamera Then ' textDirectionVertical=0
                    ' Example: a stored height of 30 with labels not facing the camera becomes 5
                    ' for the rebuild and is set back to 30 afterwards.
                    activeItem.TextLocationHeight = 5
                End If

                ' Refresh Isometric Page
                s = _isometricPage.RefreshPage(activeItem, False, True, Color.Black)
                ' All data is deleted because a Redraw method is called.
                If s Then
                    _isometricPage.DrawingPage.Invalidate()
                End If

                ' Revert activeItem
                activeItem.TextLocationHeight = tmp
            End If

        Catch ex As Exception

            s = False
            ' Revert activeItem
            activeItem.TextLocationHeight = tmp
            ' A bare Throw rethrows the original exception with its stack trace after the height
            ' is restored; the export handler shows its message.
            Throw

        End Try

        Return s

    End Function

    ''' <summary>
    ''' Counts every entry whose IncludeInOutput is set and writes the count into the drop-down text
    ''' through a localized format string. For example, 2 of 3 entries included fills the format
    ''' with "2". Nothing changes while the drop-down is hidden or read-only.
    ''' </summary>
    Private Sub RefreshSelectedItemCount()
        ' SAVEと勘違いさせないように、ドロップダウンリストのテキストを更新
        If _selectedItemDropDownList.Visible AndAlso Not _selectedItemDropDownList.ReadOnly Then

            Dim i As Integer = 0

            For Each item As IsometricData In Me.IsometricDatas
                If item.IncludeInOutput Then
                    i = i + 1
                End If
            Next

            ' V-1.1 フォーマットを変更
            _selectedItemDropDownList.Text = String.Format(getString("D0076F0014"), i.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Returns String.Empty for an empty id and Nothing when the lookup gives an empty string, so
    ''' callers can tell a missing id from a missing resource.
    ''' </summary>
    Private Function getString(ByVal id As String) As String
        If String.IsNullOrEmpty(id) Then
            Return String.Empty
        End If

        Dim s = MultiLanguageUtility.ResourceUtility.GetInstance.GetString(id)
        If String.IsNullOrEmpty(s) Then
            s = Nothing
        End If

        Return s
    End Function

    ''' <summary>
    ''' Hidden in the constructor. It rebuilds the active entry in black for output and loads it
    ''' back through temp.dxf the way RefreshIsometricPage does, with no save dialog.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click


        ' Read before the Try so Finally can put the preview flag back whatever happens inside.
        Dim Preview As Boolean = _isometricPage.ActiveItem.OutputPreview

        Try

            ' Load para
            Dim dlg As New AutoCad3DExportDialog(_isometricPage.ActiveItem)
            If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                ' Hide page 
                _isometricPage.DrawingPage.Visible = False


                Dim tmp As Integer = _isometricPage.ActiveItem.TextLocationHeight

                ' Refresh Isometric Page
                If _isometricPage.ActiveItem.TubingSystem.OutdoorUnits.Count > 0 Then
                    ' Change as Text is Horizontal 
                    If Not _isometricPage.ActiveItem.TextOrientationOptions = IsometricDrawingPage.TextOrientationOptionKeys.LabelsFaceCamera Then ' textDirectionVertical=0
                        _isometricPage.ActiveItem.TextLocationHeight = 5
                    End If

                    _isometricPage.RefreshPage(_isometricPage.ActiveItem, False, True, Color.Black)
                End If

                ' Zoom Out to fit screen
                _isometricPage.DrawingPage.ZoomFitPage(1)

                ' dxfファイル保存
                ' まず、一時的に記録する 
                Dim fn As String = System.IO.Path.Combine(_isometricPage.TemporaryFolderPath, "temp.dxf")
                ' The old temp file is removed before the new one is written, as in
                ' RefreshIsometricPage.
                If IO.File.Exists(fn) Then
                    IO.File.Delete(fn)
                End If
                _isometricPage.DrawingPage.SaveFile(fn, Belnedex.Win.Drawing.DrawingPage.FileFormats.DXF, Belnedex.Win.Drawing.DrawingPage.FileVersions.AC2000, False)
                _isometricPage.OpenFile(fn)


                ' Refresh Isometric Page
                _isometricPage.DrawingPage.Invalidate()

                ' Show page
                _isometricPage.DrawingPage.Visible = True

            End If

        Finally
            ' Runs even when the dialog or the rebuild throws, so the entry always leaves with its
            ' original preview flag.
            _isometricPage.ActiveItem.OutputPreview = Preview

        End Try


    End Sub
End Class
