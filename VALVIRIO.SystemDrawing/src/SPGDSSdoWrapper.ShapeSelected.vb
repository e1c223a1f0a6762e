' Reacts to shape selection on the active drawing page by first forwarding the event and then
' adjusting the selection and the UI to match. On the "Central Controls" page it swaps thumbnail
' background images so that only the children of selected thumbnails show the selected look. On
' other pages it drops shapes that may not stay selected, based on their object type and layer. It
' sets the copy/cut ribbon buttons and the page's shape copy permission from what remains, then
' redraws the page.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports Belnedex.DrawingObjects
Imports Commands = VALVIRIO.SystemDrawing.Model.Commands
Imports VALVIRIO.SystemDrawing.Model
Imports System.Data.Common
Imports System.Windows.Forms.DataVisualization.Charting
Imports Belnedex.Win.Drawing
Imports VALVIRIO.SystemDrawing.Model.MailReportHelper
Imports VALVIRIO.SystemDrawing.Model.Common
Imports VALVIRIO.SystemDrawing.Convert2D

Partial Public Class SPGDSSdoWrapper : Inherits SdoWrapperBase


    ''' <summary>
    ''' Copy of the pin coordinates of the first selected image shape on the Central Controls page;
    ''' it keeps its earlier value when the first selected item is not an image shape.
    ''' </summary>
    Private _selectSdoImageShapePin As SdoPoint

    ''' <summary>
    ''' The event is raised before any filtering, so listeners see the selection as the user made
    ''' it, not the trimmed one.
    ''' </summary>
    Private Sub _sdoActivePage_ShapeSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sdoActivePage.ShapeSelected

        RaiseEvent ShapeSelected(sender, e)

        If _activeSystem IsNot Nothing _
            AndAlso _activeSystem.Document IsNot Nothing _
            AndAlso _activeSystem.Document.TubingSystems IsNot Nothing _
            AndAlso _sdoActivePage.Equals(_activeSystem.Document.TubingSystems.ItemOfText("Central Controls").SdoPage) Then

            clearGuideShape()

            Dim senderPage As SdoPage = DirectCast(sender, SdoPage)


            If senderPage.Selection.Count > 0 AndAlso TypeOf senderPage.Selection.ItemAt(0) Is SdoImageShape Then
                _selectSdoImageShapePin = New SdoPoint(senderPage.Selection.ItemAt(0).Pin.X, senderPage.Selection.ItemAt(0).Pin.Y)
            End If

            ' This is a deferred query, so Any and the For Each each run it again over the page
            ' shapes; retagging inside the loop changes only Tag, not the Shapes collection.
            Dim unslect = From item As SdoShape In senderPage.Shapes
                              Where TypeOf item Is SdoImageShape AndAlso item.Tag IsNot Nothing AndAlso (DirectCast(item, SdoImageShape).Tag.ToString = "ThumbnailBack_Select")

            If unslect.Any Then
                For Each sdoImage As SdoImageShape In unslect
                    sdoImage.Image = _activeSystem.Document.ImageManager.GetImage("CentralControlsUnSelect".ToLower)
                    sdoImage.Tag = "ThumbnailBack_UnSelect"
                Next
            End If

            ' Only selected image shapes with a tag and at least one child key qualify; each one's
            ' first child becomes the highlighted background, so a thumbnail with several children
            ' highlights just one.
            Dim sdoImageShapes2 = From item As SdoShape In senderPage.Selection
                                  Where TypeOf item Is SdoImageShape AndAlso item.Tag IsNot Nothing AndAlso item.ChildShapeKeys.Any
            If sdoImageShapes2.Any Then
                For Each controlBackShape As SdoShape In sdoImageShapes2
                    Dim shape = DirectCast(senderPage.Shapes.Item(controlBackShape.ChildShapeKeys.Item(0)), SdoImageShape)
                    shape.Image = _activeSystem.Document.ImageManager.GetImage("CentralControlsSelect".ToLower)
                    shape.Tag = "ThumbnailBack_Select"
                Next
            End If

            senderPage.Shapes.RefreshAll()
            senderPage.Draw()

        Else
            ' When a large PAC system is in riser input mode, nothing may stay selected, and the
            ' sub exits before any ribbon or redraw update.
            If InputMode = GlobalModule.InputModeTypes.LargePacRiser AndAlso _
                _activeSystem.isLargePAC = True Then
                _sdoActivePage.Selection.Clear()
                Exit Sub

            ElseIf InputMode <> GlobalModule.InputModeTypes.LargePacBranch AndAlso _
                InputMode <> GlobalModule.InputModeTypes.LargePacRiser Then


                ' Copy and cut stay enabled unless a case below turns them off; LC, RAC and IMS
                ' systems and any selection containing an outdoor unit always disable them.
                Dim isEnable As Boolean = True
                If _activeSystem.IsLC OrElse _activeSystem.IsRAC OrElse _activeSystem.IsIMS Then
                    isEnable = False
                ElseIf _sdoActivePage.Selection.Where(Function(item) TypeOf item.Tag Is OutdoorUnit).Any Then
                    isEnable = False
                End If

                If isEnable Then
                    If _sdoActivePage.Selection.Count = 1 Then
                        Dim shape As SdoShape = _sdoActivePage.Selection.First
                        Select Case GetObjectType(shape.Tag)
                            ' A flow selector disables copy only when it has a non-multi master,
                            ' but the selection is cleared whenever it sits on the active floor's
                            ' control layer, whatever its master.
                            Case ObjectTypeKeys.電磁弁
                                Dim selector = DirectCast(shape.Tag, FlowSelector)
                                If selector.Master IsNot Nothing AndAlso selector.Master.IsMulti = False Then
                                    isEnable = False
                                End If
                                ' The fixed control layer value 3 is mapped to the active floor's
                                ' own key before comparing, so shapes on another floor's control
                                ' layer keep their selection.
                                Dim layerKey As Integer = _activeSystem.ConvertToActiveFloorLayerKey(CInt(LayerName.Control))
                                If shape.LayerKey <> layerKey Then
                                    Exit Select
                                End If

                                ActivePage.Selection.Clear()

                                Exit Select
                            ' A flow sensor always disables copy, and it is deselected only when
                            ' it is on the active floor's control layer.
                            Case ObjectTypeKeys.FlowSensor
                                Dim layerKey As Integer = _activeSystem.ConvertToActiveFloorLayerKey(CInt(LayerName.Control))
                                If shape.LayerKey = layerKey Then
                                    ActivePage.Selection.Clear()
                                End If
                                isEnable = False
                                Exit Select
                            Case ObjectTypeKeys.分岐菅 _
                                , ObjectTypeKeys.テキスト _
                                , ObjectTypeKeys.RiserName _
                                , ObjectTypeKeys.BranchText _
                                , ObjectTypeKeys.RiserSymbol
                                isEnable = False
                                Exit Select
                            ' Fan coil text is deselected but leaves copy enabled.
                            Case ObjectTypeKeys.FanCoilText
                                ActivePage.Selection.Clear()
                                Exit Select
                        End Select

                    Else
                        Dim isClearCommponent = False
                        Dim iscontainerBackUpBranch = False

                        Dim selectCount = ActivePage.Selection.Count


                        ' The flag stays False only when the selected count equals both the Branch
                        ' count and the Riser count.
                        If Not (selectCount = ActivePage.Selection.Where(Function(row) TypeOf row.Tag Is Branch).Count _
                            AndAlso ActivePage.Selection.Count = ActivePage.Selection.Where(Function(row) TypeOf row.Tag Is Riser).Count) Then
                            iscontainerBackUpBranch = True
                        End If

                        Dim clearFlowsensor = False

                        ' Walks backwards because items are removed by index; removing at i leaves
                        ' the indexes of the items not yet visited unchanged.
                        For i As Integer = Me.ActivePage.Selection.Count - 1 To 0 Step -1
                            Dim objecttype = GetObjectType(ActivePage.Selection.ItemAt(i).Tag)
                            Select Case objecttype
                                Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.BranchText
                                    ' When the flag is already True, every branch pipe or branch
                                    ' text met here is removed from the selection.
                                    If Not iscontainerBackUpBranch Then
                                        iscontainerBackUpBranch = True
                                    Else
                                        ActivePage.Selection.Remove(ActivePage.Selection.ItemAt(i))
                                        clearFlowsensor = True
                                    End If
                                Case ObjectTypeKeys.FlowSensor
                                    Dim layerKey As Integer = _activeSystem.ConvertToActiveFloorLayerKey(CInt(LayerName.Control))
                                    Dim shape = ActivePage.Selection.ItemAt(i)
                                    If shape.LayerKey = layerKey Then
                                        ActivePage.Selection.Remove(shape)
                                    End If
                                    clearFlowsensor = True
                                Case ObjectTypeKeys.電磁弁
                                    Dim layerKey As Integer = _activeSystem.ConvertToActiveFloorLayerKey(CInt(LayerName.Control))
                                    Dim shape = ActivePage.Selection.ItemAt(i)
                                    If shape.LayerKey = layerKey Then
                                        ActivePage.Selection.Remove(shape)
                                    End If
                                    clearFlowsensor = True
                                Case ObjectTypeKeys.FanCoilText
                                    ActivePage.Selection.Remove(ActivePage.Selection.ItemAt(i))
                                    clearFlowsensor = True
                            End Select
                        Next
                        ' The page is redrawn here only when a case above ran; the page is drawn
                        ' again at the end in any case.
                        If clearFlowsensor Then
                            ActivePage.Draw()
                        End If

                    End If
                End If

                ' Both ribbon buttons and the page's AllowShapeCopy follow the same flag, so the
                ' menu and the page-level copy stay in step.
                _root.MainWindow._copyRibbonButton.Enabled = isEnable
                _root.MainWindow._cutRibbonButton.Enabled = isEnable
                _sdoActivePage.AllowShapeCopy = isEnable

                SetUndoRedoEnabled()

                If _activeSystem IsNot Nothing Then
                    ' Before the final draw, each tube that has a shape gets its draw callback set
                    ' to that tube's own TubeDrawShape, so the redraw below draws tubes through
                    ' it.
                    For Each tubeItem As Tube In _activeSystem.Tubes
                        If tubeItem.Shape IsNot Nothing Then
                            tubeItem.Shape.DrawShape = AddressOf tubeItem.TubeDrawShape
                        End If
                    Next
                End If
                _sdoActivePage.Draw()
            End If
        End If

    End Sub

    ''' <summary>The control wiring decoration layer, on which AutoWiring draws the flow selector icons (layer 3).</summary>
    Private Enum LayerName
        ''' <summary>
        ''' This value is passed to ConvertToActiveFloorLayerKey, which gives the layer key used on
        ''' the active floor.
        ''' </summary>
        Control = 3
    End Enum

End Class
