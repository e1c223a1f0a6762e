' Handles the instrument diagram form's display options: legend formatting, tool check box reset,
' block grid sizing, layer visibility, output flags, paper orientation, toolbox drag-drop, the
' close prompt and background image loading and adjustment. The shared _eventCancel flag is raised
' while code sets controls itself, so handlers that test it skip their work instead of
' re-entering. Block count changes pass through AdjustShapes before RefreshSdoGrid, and only then
' are the counts stored on ActiveInstrumentDiagram, because AdjustShapes compares against those
' stored counts. Background adjustment copies the numeric values into _adjustValuePosition and
' _adjustMagnificationRatio, and RunBackgroundAdjust then checks every shape before it changes any
' of them.
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects.BaseCollections
Imports Belnedex.DrawingObjects

Imports MultiLanguageUtility

Partial Public Class InstDiaglam
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Supplies the legend combo's display text. A null item shows empty text, and the three
    ''' AgeNumber cases get localized strings. Any other item, and any AgeNumber value outside those
    ''' cases, keeps its default text.
    ''' </summary>
    Private Sub _legendCombo_Format(ByVal sender As Object, ByVal e As ListControlConvertEventArgs) Handles _legendCombo.Format
        If e.ListItem Is Nothing Then
            e.Value = String.Empty
            Return
        End If

        If TypeOf (e.ListItem) Is AgeNumber Then
            Select Case CType(e.ListItem, AgeNumber)
                Case AgeNumber.None
                    e.Value = _langUty.GetString("D0121F0010")
                Case AgeNumber.AgelessControlType
                    e.Value = _langUty.GetString("D0121F0011")
                Case AgeNumber.One
                    e.Value = _langUty.GetString("D0121F0012")
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Assigns only when the mode differs, so asking for the current mode again does nothing.
    ''' </summary>
    Private Sub SetActionMode(ByVal newMode As SdoActionModes)

        If _sdoActivePage.ActionMode <> newMode Then
            _sdoActivePage.ActionMode = newMode
        End If

    End Sub

    ''' <summary>
    ''' Runs only when the page returns to 選択 mode. It clears the check box of the tool that was
    ''' active at mouse-down, so the toolbar matches the page again.
    ''' </summary>
    Private Sub SdoPage_ModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sdoActivePage.ActionModeChanged
        If _sdoActivePage.ActionMode <> SdoActionModes.選択 Then Return

        ' Resets the active layer before the check boxes change.
        _sdoActivePage.ActiveLayerKey = 0
        ' The unchecks below are wrapped in _eventCancel, so handlers that test the flag ignore
        ' them.
        Me._eventCancel = True
        Select Case _sdoActivePage.ActionModeOfMouseDownTime
            ' The four line-type check boxes all draw in 直角ポリライン mode, so all of them are cleared
            ' together.
            Case SdoActionModes.直角ポリライン
                _rs485Check.Checked = False
                _uhCheck.Checked = False
                _uvCheck.Checked = False
                _abCheck.Checked = False
            Case SdoActionModes.単線
                _lineCheck.Checked = False
            Case SdoActionModes.スプライン
                _curveCheck.Checked = False
            Case SdoActionModes.長方形
                _squareCheck.Checked = False
            Case SdoActionModes.円
                _circleCheck.Checked = False
            Case SdoActionModes.楕円
                _roundCheck.Checked = False
            Case SdoActionModes.テキスト
                _textCheck.Checked = False
        End Select
        Me._eventCancel = False

    End Sub

    ''' <summary>
    ''' Handles both X and Y count changes. Changes made by code under _eventCancel (from
    ''' SetBlockSizeNumericControl or the step-back in AdjustShapes) are ignored here.
    ''' </summary>
    Private Sub BlockCount_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _yCountNum.ValueChanged, _xCountNum.ValueChanged
        If Me._eventCancel Then Exit Sub
        If Me._sdoActivePage Is Nothing Then
            Return
        End If
        ' AdjustShapes may refuse the change after stepping the value back up; the grid is then
        ' left as it was.
        If AdjustShapes(TryCast(sender, NumericUpDown)) = False Then
            Exit Sub
        End If
        _sdoTool.RefreshSdoGrid(_sdoActivePage, _xCountNum.Value, _yCountNum.Value)
        ' A null sender still refreshes the grid but skips the zoom and does not store the counts.
        If sender Is Nothing Then Exit Sub
        _sdoActivePage.ZoomAll()
        ' The counts are stored only after a successful adjustment, because AdjustShapes treats
        ' them as the previous counts on the next change.
        ActiveInstrumentDiagram.BlockCountX = _xCountNum.Value
        ActiveInstrumentDiagram.BlockCountY = _yCountNum.Value

    End Sub

    ''' <summary>
    ''' Decides whether a new block count can be used and, for Y, moves shapes by one block of 200
    ''' units. It returns True at once for a null sender, for any increase of X, and when the
    ''' drawing layers hold no top-level shapes.
    ''' </summary>
    Private Function AdjustShapes(ByVal sendNum As NumericUpDown) As Boolean
        Dim isModifyScale As Boolean = True
        If sendNum Is Nothing Then
            Return isModifyScale
        End If

        If sendNum Is _xCountNum AndAlso sendNum.Value > ActiveInstrumentDiagram.BlockCountX Then
            Return isModifyScale
        End If

        ' Takes only shapes on _drawLayers that have no parent shape; child shapes are not moved
        ' here.
        Dim shapes = From sp In _sdoActivePage.Shapes Where _drawLayers.Contains(sp.LayerKey) AndAlso sp.ParentShape Is Nothing
        If shapes.Any = False Then
            Return isModifyScale
        End If

        ' Finds the right-most edge (X2) and the smallest top (Y1) over those shapes.
        Dim maxX As Double = Double.MinValue
        Dim minY As Double = Double.MaxValue
        For Each s In shapes
            maxX = Math.Max(s.RectRegion.X2, maxX)
            minY = Math.Min(s.RectRegion.Y1, minY)
        Next

        If sendNum Is _xCountNum Then
            ' The width allowed is 200 per block plus 10. Example: reducing X to 3 allows 610, so
            ' a shape ending at 700 makes the value step back up under _eventCancel, and False is
            ' returned.
            If 200 * sendNum.Value + 10 < maxX Then
                isModifyScale = False
                _eventCancel = True
                sendNum.UpButton()
                _eventCancel = False
            End If
        ElseIf sendNum Is _yCountNum Then
            ' An increase of Y moves every shape +200 in Y. This is one block however far the
            ' value jumped.
            If sendNum.Value > ActiveInstrumentDiagram.BlockCountY Then
                For Each sp In shapes
                    Dim newPin = New SdoPoint(sp.Pin.X, sp.Pin.Y + 200)

                    sp.Pin = newPin
                    sp.Refresh()
                Next
            End If

            ' A decrease of Y is allowed only when every shape can move −200 and stay at Y ≥ 0.
            ' Example: smallest Y1 of 150 gives −50, so the value steps back and False is
            ' returned; a smallest Y1 of 250 moves all shapes to Y1 of 50 or more.
            If sendNum.Value < ActiveInstrumentDiagram.BlockCountY Then
                If minY - 200 < 0 Then
                    isModifyScale = False
                    _eventCancel = True
                    sendNum.UpButton()
                    _eventCancel = False
                Else
                    For Each sp In shapes
                        Dim newPin = New SdoPoint(sp.Pin.X, sp.Pin.Y - 200)

                        sp.Pin = newPin
                        sp.Refresh()
                    Next
                End If
            End If
        End If

        Return isModifyScale

    End Function

    ''' <summary>
    ''' Sets both counts under _eventCancel, so BlockCount_ValueChanged does nothing: no shapes move
    ''' and the grid is not refreshed. With overFailed True, a value above Maximum returns False
    ''' before anything changes; with False it is clamped to Maximum. A value below Minimum is
    ''' always clamped.
    ''' </summary>
    Public Function SetBlockSizeNumericControl(ByVal x As Integer,
                                               ByVal y As Integer,
                                               Optional ByVal overFailed As Boolean = True) As Boolean
        '上限を超えていた場合は失敗と返す
        If x > _xCountNum.Maximum Then
            If overFailed = True Then Return False
            x = _xCountNum.Maximum
        ElseIf x < _xCountNum.Minimum Then
            x = _xCountNum.Minimum
        End If

        If y > _yCountNum.Maximum Then
            If overFailed = True Then Return False
            y = _yCountNum.Maximum
        ElseIf y < _yCountNum.Minimum Then
            y = _yCountNum.Minimum
        End If

        ' Both values are assigned only after both checks pass, so a Y failure leaves X unchanged
        ' as well.
        Me._eventCancel = True

        _xCountNum.Value = x
        _yCountNum.Value = y

        Me._eventCancel = False

        Return True

    End Function


    ''' <summary>
    ''' Moves top-level drawing-layer shapes by 200 in Y for each added block. Example: addYBlock 2
    ''' moves them 400. Zero or a negative number does nothing, and the count controls are not
    ''' changed.
    ''' </summary>
    Public Sub MoveShapeForAddBlockCountY(addYBlock As Integer)

        Dim shapes = From sp In _sdoActivePage.Shapes Where _drawLayers.Contains(sp.LayerKey) AndAlso sp.ParentShape Is Nothing
        If shapes.Any = True AndAlso addYBlock > 0 Then

            For Each shape In shapes
                shape.Pin = New SdoPoint(shape.Pin.X, shape.Pin.Y + 200 * addYBlock)
                shape.Refresh()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Stores the flag and applies it to layer 60 on every tab whose Tag holds an InstrumentDiagram
    ''' with a page. Only the active page is redrawn.
    ''' </summary>
    Private Sub _dispRcCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _dispRcCheck.CheckedChanged
        If Me._eventCancel Then Exit Sub

        _dispRmc = _dispRcCheck.Checked
        'レイヤー設定
        For Each gamenTab As TabPage In Me._sdoTab.TabPages
            Dim tabDiagram = TryCast(gamenTab.Tag, InstrumentDiagram)
            If tabDiagram Is Nothing Then Continue For
            If tabDiagram.SdoPage Is Nothing Then Continue For
            tabDiagram.SdoPage.Layers(60).Visible = _dispRmc
        Next

        If Me._sdoActivePage Is Nothing Then Exit Sub
        Me._sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' Same steps as the handler above, but for layer 70 and the _dispAB flag.
    ''' </summary>
    Private Sub _dispABCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _dispABCheck.CheckedChanged
        If Me._eventCancel Then Exit Sub

        _dispAB = _dispABCheck.Checked
        'レイヤー設定
        For Each gamenTab As TabPage In Me._sdoTab.TabPages
            Dim tabDiagram = TryCast(gamenTab.Tag, InstrumentDiagram)
            If tabDiagram Is Nothing Then Continue For
            If tabDiagram.SdoPage Is Nothing Then Continue For
            tabDiagram.SdoPage.Layers(70).Visible = _dispAB
        Next

        If Me._sdoActivePage Is Nothing Then Exit Sub
        Me._sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' The layer key used here comes from _bgMinScaleImageSize, not a fixed number.
    ''' </summary>
    Private Sub _dispGridCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _dispGridCheck.CheckedChanged
        If Me._eventCancel Then Exit Sub

        _dispGrid = _dispGridCheck.Checked
        'レイヤー設定
        For Each gamenTab As TabPage In Me._sdoTab.TabPages
            Dim tabDiagram = TryCast(gamenTab.Tag, InstrumentDiagram)
            If tabDiagram Is Nothing Then Continue For
            If tabDiagram.SdoPage Is Nothing Then Continue For
            tabDiagram.SdoPage.Layers(_bgMinScaleImageSize).Visible = _dispGrid
        Next

        If Me._sdoActivePage Is Nothing Then Exit Sub
        Me._sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' Only records the flag; nothing is redrawn.
    ''' </summary>
    Private Sub _outLegendCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _outLegendCheck.CheckedChanged
        If Me._eventCancel Then Exit Sub

        _outLegned = _outLegendCheck.Checked
    End Sub

    Private Sub _outFrameCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _outFrameCheck.CheckedChanged
        If Me._eventCancel Then Exit Sub

        _outFrame = _outFrameCheck.Checked
    End Sub

    ''' <summary>
    ''' Writes the chosen orientation to the diagram of the selected tab. A tab whose Tag is not an
    ''' InstrumentDiagram is ignored.
    ''' </summary>
    Private Sub _orientationCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _orientationCombo.SelectedIndexChanged
        If Me._eventCancel Then Exit Sub

        Dim selectedGamenTab = TryCast(Me._sdoTab.SelectedTab.Tag, InstrumentDiagram)
        If selectedGamenTab Is Nothing Then Exit Sub

        selectedGamenTab.Orientation = CType(_orientationCombo.SelectedItem, Belnedex.DrawingObjects.SdoPaperOrientations)

    End Sub

    ''' <summary>
    ''' The system tree is rebuilt so the new setting takes effect.
    ''' </summary>
    Private Sub _showAllChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles _showAllCheckBox.CheckedChanged
        If Me._eventCancel Then Exit Sub
        _showAllsys = _showAllCheckBox.Checked
        InitialSystemTree()
    End Sub

    ''' <summary>
    ''' Detects unsaved edits by serializing the current diagrams and a freshly saved copy, then
    ''' comparing the XML text of the two. A background edit alone is also enough to prompt.
    ''' </summary>
    Private Sub InstDiaglam_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim xdoc = XmlTools.CreateXmlDocument()
        Dim xnode = xdoc.CreateElement(Document.XmlNodeName.InstrumentDiaglams)
        _doc.InstDiaglams.AppendXml(xnode)

        ' saveInstDiaglams fills a new collection from the form's state; _doc.InstDiaglams itself
        ' is only serialized here.
        Dim newInstDiaglams = New InstrumentDiagrams(_doc)
        saveInstDiaglams(newInstDiaglams)

        Dim newXnode = xdoc.CreateElement(Document.XmlNodeName.InstrumentDiaglams)
        newInstDiaglams.AppendXml(newXnode)

        If xnode.OuterXml.Equals(newXnode.OuterXml) = False OrElse _editBackGroundData = True Then

            Dim cfmmessage As String = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0025M0000")

            If (MessageBox.Show(Me, _
                                cfmmessage, _
                                MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0061M0012"), _
                                MessageBoxButtons.OKCancel) = DialogResult.Cancel) Then

                ' Cancel keeps the form open and skips the image release below.
                e.Cancel = True
                Exit Sub
            End If

            ' After OK, the background edits are rolled back before closing.
            RollbackBackGroundData()
        End If

        ' Images and background are released on every close that is not cancelled.
        ReleaseImages()
        ReleaseBackGround()
    End Sub


    ''' <summary>
    ''' Starts a toolbox drag by reusing the click logic to enter drag-drop mode. DoDragDrop blocks
    ''' until the drop ends, and the drag mode and guide shape are cleared afterwards.
    ''' </summary>
    Private Sub controllersListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles _ctrlList.ItemDrag
        If _ctrlList.SelectedItems.Count = 0 Then Exit Sub

        _sdoTool.doc = _doc

        controllersListView_Click(sender, e)

        ' The drag runs only if the page's operation mode name is "ToolBoxInput" after the click
        ' logic.
        If _sdoActivePage.OperationModeCustomShapeUniqueName = "ToolBoxInput" Then
            Me._ctrlList.DoDragDrop(Me._ctrlList.SelectedItems(0), DragDropEffects.All)
            Me._sdoTool.EndDragDropMode()
            Me._sdoTool.ClearGuideShape()
            Me._sdoActivePage.Draw()
        End If

    End Sub
    ''' <summary>
    ''' Not wired by Handles; it is called from the ItemDrag handler, and sender must be a ListView.
    ''' </summary>
    Private Sub controllersListView_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If _ctrlList.SelectedItems.Count = 0 Then Exit Sub

        Dim lListView = CType(sender, ListView)
        Dim tag = lListView.SelectedItems(0).Tag
        ' The tool's page is set only when none is set, so an existing page is kept.
        If _sdoTool.ActivePage Is Nothing Then
            _sdoTool.ActivePage = Me._sdoActivePage
        End If
        If lListView.SelectedItems.Count > 0 AndAlso _
            tag IsNot Nothing Then
            ' Items with no Tag start nothing; others switch to Normal mode before drag-drop mode
            ' starts with that Tag.
            _sdoTool.SdoWrapperActionMode = InstDiagramConst.SdoWrapperActionModeKeys.Normal
            _sdoTool.StartDragDropMode(tag)

        End If
    End Sub

    ''' <summary>
    ''' Takes a snapshot of the current background's pin, size and brightness, runs the background
    ''' dialog, then marks the background as edited if anything differs.
    ''' </summary>
    Private Sub Button_LoadBackGroundImage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_LoadBGImage.Click
        Dim beCurrentExists As Boolean = False
        Dim orgPoint As New SdoPoint
        Dim orgSize As New SdoSize
        Dim beforeBrightness As Integer = 0

        Dim currentBackObj = GetInstBackGroundObject(-1)
        If currentBackObj IsNot Nothing Then
            beCurrentExists = True
            orgPoint = currentBackObj.AfterLoadShapePin
            orgSize = currentBackObj.AfterLoadShapeSize
            beforeBrightness = currentBackObj.Brightness
        End If
        Dim dlg = New BackGroundDialog(_root, Me._sdoActivePage, True, GlobalModule.ToolMode.SystemDrawing)

        If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim instObj = GetInstBackGroundObject(-1)
            If instObj IsNot Nothing Then
                ' The shape's current pin and size are recorded as its post-load values.
                instObj.AfterLoadShapePin = instObj.Shape.Pin
                instObj.AfterLoadShapeSize = New Belnedex.DrawingObjects.SdoSize(instObj.Shape.Width, instObj.Shape.Height)
                _imageWidth = instObj.Shape.ImageWidth
                _imageHeight = instObj.Shape.ImageHeight

                SetDispBGControlUI(1)

                ' The edit flag is set if no background existed before, or if the pin, size or
                ' brightness differs from the snapshot.
                If beCurrentExists = False OrElse orgPoint.Equals(instObj.AfterLoadShapePin) = False _
                    OrElse orgSize.Equals(instObj.AfterLoadShapeSize) = False OrElse beforeBrightness <> currentBackObj.Brightness Then
                    _editBackGroundData = True
                End If
            Else
                SetDispBGControlUI(0)
                ' Removing a background that existed counts as an edit.
                If beCurrentExists = True Then _editBackGroundData = True
            End If
        Else
            SetDispBGControlUI()
        End If

        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' One handler serves all three numerics. Each time it copies all three values, and the single
    ''' scale value is applied to both axes.
    ''' </summary>
    Private Sub NumericUpDown_BackGroundScale_ValueChanged(sender As System.Object, e As System.EventArgs) Handles NumericUpDown_BGScale.ValueChanged,
                                                                                                                 NumericUpDown_BGPosX.ValueChanged,
                                                                                                                 NumericUpDown_BGPosY.ValueChanged
        If Me._sdoActivePage Is Nothing Then Exit Sub
        If Me._eventCancel Then Exit Sub

        _adjustValuePosition.XPosition = NumericUpDown_BGPosX.Value
        _adjustValuePosition.YPosition = NumericUpDown_BGPosY.Value

        _adjustMagnificationRatio.Horizontal = NumericUpDown_BGScale.Value
        _adjustMagnificationRatio.Vertical = NumericUpDown_BGScale.Value

        ' Collects the top-level shapes (ParentShapeKey = -1) on the background picture layers.
        Dim bgLayerList = GetBackgroundLayerList(_sdoActivePage, LayerOwnerDatas.BackgroundPicture)

        Dim parentShapeKeys As New SdoShapeKeyList
        For Each bgLayer In bgLayerList
            For Each shapeKey In DirectCast(_sdoActivePage.Shapes.GetLayerShapeKeys(bgLayer.Key), List(Of Integer))
                If _sdoActivePage.Shapes(shapeKey).ParentShapeKey = -1 Then
                    parentShapeKeys.Add(shapeKey)
                End If
            Next
        Next

        If parentShapeKeys.Count = 0 Then
            ' Message boxes are suppressed while _actTabChangeProc is set.
            If _actTabChangeProc = False Then MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0070M0001"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim retException As Exception = Nothing
        ' On success, clears the selection, redraws and marks the page unsaved.
        If RunBackgroundAdjust(_sdoActivePage, parentShapeKeys, retException) = True Then
            _sdoActivePage.Selection.Clear()
            _sdoActivePage.Draw()

            _sdoActivePage.Saved = False
        Else
            If _actTabChangeProc = False Then MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0070M0000"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    Private Sub _adjustCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _adjustCheck.CheckedChanged
        If _adjustCheck.Checked = True Then
            SetDispBGControlUI(2)
        Else
            SetDispBGControlUI(1)
        End If
    End Sub
    ''' <summary>
    ''' One handler serves six buttons; Select Case True runs the first case whose sender matches.
    ''' Every click sets the edit flag.
    ''' </summary>
    Private Sub _bgSizeupBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _bgSizeupBtn.Click, _bgSizedownBtn.Click, _bgPosUpBtn.Click, _bgPosDown.Click, _bgPosLeft.Click, _bgPosRight.Click
        Select Case True
            Case sender Is _bgSizeupBtn
                ChangeScalingOfBackGroundImage(scaleUpDownKeys.Up)
            Case sender Is _bgSizedownBtn
                ChangeScalingOfBackGroundImage(scaleUpDownKeys.Down)
            Case sender Is _bgPosUpBtn
                MoveCurrentBackGroundImage(moveDirectionKeys.Up)
            Case sender Is _bgPosDown
                MoveCurrentBackGroundImage(moveDirectionKeys.Down)
            Case sender Is _bgPosLeft
                MoveCurrentBackGroundImage(moveDirectionKeys.Left)
            Case sender Is _bgPosRight
                MoveCurrentBackGroundImage(moveDirectionKeys.Right)
        End Select

        _editBackGroundData = True
    End Sub

    ''' <summary>
    ''' Reloads each image shape from the temporary image folder using its item's ImageName. Null
    ''' shapes are skipped, and the result is always True.
    ''' </summary>
    Private Function loadImage(ByVal data As InstrumentDiagram) As Boolean
        Dim loadImageFolder As String = _doc.InstDiaglams.ImageTemporary.FullPath
        For Each imageitem In data.ImageItems
            For Each imageShape In imageitem.Shapes
                If imageShape IsNot Nothing Then
                    imageShape.Image = _sdoTool.GetImageFromPath(IO.Path.Combine(loadImageFolder, imageitem.ImageName))
                    imageShape.Refresh()

                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Finds the background entries for this diagram's key in InstrumentDiag mode and uses only the
    ''' first one. Returns False when there is none or its image file is missing.
    ''' </summary>
    Private Function InitializeBackground(ByVal data As InstrumentDiagram) As Boolean
        Dim backObjs = From sd In _doc.BackGroundCollection Where sd.SystemKey = data.Key AndAlso sd.ToolMode = GlobalModule.ToolMode.InstrumentDiag

        If backObjs.Any = False Then
            Return False
        End If

        Dim imagePath = backObjs(0).OwnerCollection.TemporaryFolderPath.FullPath & "\" & backObjs(0).OriginImageFileName

        If IO.File.Exists(imagePath) = False Then
            Return False
        End If
        ' Builds the image shape from the stored pin and size and links it back to the entry.
        Dim backShape As SdoImageShape = UpdateBackgroundFile(data.SdoPage, imagePath, backObjs(0).AfterLoadShapePin, backObjs(0).AfterLoadShapeSize)
        backObjs(0).Shape = backShape

        ' When _divideImage is set, only the first image shape on _layerKey gets the divided image
        ' with the entry's brightness. The page is then marked unsaved and redrawn.
        If data.SdoPage IsNot Nothing AndAlso _divideImage IsNot Nothing Then
            For Each sp In data.SdoPage.Shapes
                If sp.LayerKey = _layerKey AndAlso sp.ShapeType = SdoShapeTypes.イメージ Then
                    Dim img = DirectCast(sp, SdoImageShape)
                    BackGroundDialog.SetDevideImage(img.DivideImage, _divideImage, backObjs(0).Brightness)
                    img.Refresh()

                    data.SdoPage.Saved = False
                    Exit For
                End If
            Next
            data.SdoPage.Draw()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Stores the diagram's image location and scale in _initializeInsertImageData, then loads by
    ''' path.
    ''' </summary>
    Private Function LoadBackgroundFile(page As SdoPage, data As InstrumentDiagram) As Boolean
        _initializeInsertImageData = New InitializeImageData(data.BackImageLocation.X,
                                                             data.BackImageLocation.Y,
                                                             data.BackImageScale)
        Return LoadBackgroundFile(page, data.BackImagePath)

    End Function
    ''' <summary>
    ''' A missing file returns False and changes no state.
    ''' </summary>
    Private Function LoadBackgroundFile(page As SdoPage, filePath As String) As Boolean

        If System.IO.File.Exists(filePath) = False Then
            Return False
        End If

        _fileInitialDirectory = System.IO.Path.GetDirectoryName(filePath)

        ' On success, marks the active page unsaved, enables the three background numerics and
        ' records the loaded path.
        If UpdateBackgroundFile(page, filePath) = True Then
            _sdoActivePage.Saved = False

            NumericUpDown_BGScale.Enabled = True
            NumericUpDown_BGPosX.Enabled = True
            NumericUpDown_BGPosY.Enabled = True

            _loadFilePath = filePath
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Works in two passes. The first converts a point built from the position plus size times
    ''' ratio to device coordinates for every shape. Any exception stops it, fills retException and
    ''' returns False, so no shape moves. The second pass pins and scales each shape.
    ''' </summary>
    Private Function RunBackgroundAdjust(ByVal page As SdoPage, ByVal backgroundParentShapeKeys As SdoShapeKeyList, ByRef retException As Exception) As Boolean
        Dim isAdjustOK As Boolean = False
        retException = Nothing

        For Each pshapeKey In backgroundParentShapeKeys
            Dim pshape = page.Shapes(pshapeKey)
            Try

                Dim backParentRegion = pshape.RectRegion
                Dim midPoint = New SdoPoint(_adjustValuePosition.XPosition + (backParentRegion.Width * _adjustMagnificationRatio.Horizontal),
                                            _adjustValuePosition.YPosition + (backParentRegion.Height * _adjustMagnificationRatio.Vertical))

                page.ScreenDevice.GetDevicePoint(midPoint)
            Catch ex As Exception
                retException = ex
            End Try
            If retException IsNot Nothing Then
                isAdjustOK = False
                Exit For
            End If
        Next

        If retException IsNot Nothing Then Return False

        For Each pshapeKey In backgroundParentShapeKeys
            Dim pshape = page.Shapes(pshapeKey)
            pshape.Pin = New SdoPoint(_adjustValuePosition.XPosition, _adjustValuePosition.YPosition)

            Dim ratio As New ImageScaleAdjustParam(page,
                                                   _imageWidth,
                                                   _imageHeight)

            ' Each multiplier comes to ratio × aspect factor. Example: Horizontal 2 with
            ' ImageAspectDivWidth 0.5 gives a width multiplier of 1.
            Dim calcWidth = pshape.Width * ((_adjustMagnificationRatio.Horizontal * ratio.ImageAspectDivWidth))
            Dim calcHeight = pshape.Height * ((_adjustMagnificationRatio.Vertical * ratio.ImageAspectDivHeight))

            Dim widthMulti = calcWidth / pshape.Width
            Dim heightMulti = calcHeight / pshape.Height

            ' Scales about the new pin, so the pin position stays fixed.
            pshape.ChangeScale(pshape.Pin, widthMulti, heightMulti)

            pshape.Refresh()
            pshape.ZOrder(1)

            isAdjustOK = True
        Next

        ' An empty key list gives False even though nothing failed.
        Return isAdjustOK
    End Function

End Class
