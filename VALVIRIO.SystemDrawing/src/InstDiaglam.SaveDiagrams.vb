' Saves the diagram editor's state and handles its image-template and tree drag operations. On
' save, the selected tab's control values are first written into that tab's InstrumentDiagram.
' Then _doc.InstDiaglams is cleared and rebuilt from every tab, and the text templates are
' imported. The form fields _doc, _sdoTab, _textTempList, _sdoTool and _sdoActivePage are shared
' across these handlers. The same file also builds the localized size legend with its layout
' metrics, loads and edits the template viewer, and starts drag-and-drop of templates or tree
' symbols onto the active page.
Option Explicit On
Imports System.IO
Imports C1.Win.C1Ribbon
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class InstDiaglam
    Inherits System.Windows.Forms.Form


#Region "変数"

#End Region

#Region "計装系統図フォーム初期化"

    ''' <summary>
    ''' 計装系統図保存ボタン押下
    ''' </summary>
    Private Sub _saveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _saveButton.Click

        '現在作業中のタブページの状態を確定
        SaveTempDiaglam()

        '全てのインスタンス計装図をsdofileに書き出す.
        Call saveInstDiaglams(_doc.InstDiaglams)

        ' This runs only after the tab state is committed and the collection has been rebuilt from
        ' the tabs.
        SaveTempNowBackGroundData()

        For index As GlobalModule.TextTempIndex = 0 To GlobalModule.TextTempIndex.TitleComment
            _doc.InstDiaglams.TextTemps(index).Import(_textTempList(index))
        Next

    End Sub

    ''' <summary>
    ''' 現在作業中のタブページの状態を確定
    ''' </summary>
    Private Sub SaveTempDiaglam()

        ' Each tab keeps its diagram in Tag. TryCast yields Nothing for a tag of any other type,
        ' and the Return below then leaves the diagram unchanged.
        Dim instDiag As InstrumentDiagram = TryCast(_sdoTab.SelectedTab.Tag, InstrumentDiagram)

        If instDiag Is Nothing Then Return

        ' NumericUpDown values are Decimal, and CInt rounds them to the nearest integer, with
        ' halves going to the even value.
        instDiag.BlockCountX = CInt(_xCountNum.Value)
        instDiag.BlockCountY = CInt(_yCountNum.Value)
        ' The orientation is read from the combo's selected item, so that item must convert with
        ' CInt.
        instDiag.Orientation = CInt(_orientationCombo.SelectedItem)
        instDiag.BackImagePath = _loadFilePath
        instDiag.BackImageLocation = New Point(CInt(NumericUpDown_BGPosX.Value), CInt(NumericUpDown_BGPosY.Value))
        instDiag.BackImageScale = CInt(NumericUpDown_BGScale.Value)
        ' Setting the page back to the 選択 action mode means no drawing mode is left active on the
        ' committed page.
        instDiag.SdoPage.ActionMode = SdoActionModes.選択
    End Sub

    ''' <summary>
    ''' 全てのInstDiaglamをdoc.sdofileに書き出す。
    ''' </summary>
    Private Sub saveInstDiaglams(ByRef instDiag As InstrumentDiagrams)

        ' Clearing first means the collection ends up holding only the tabs that exist now.
        ' Diagrams of closed tabs do not survive the save.
        instDiag.Clear()

        With instDiag
            .ViewRemote = _dispRmc
            .ViewABwire = _dispAB
            .ViewGrid = _dispGrid
            .OutLegend = _outLegned
            .OutFrame = _outFrame
            .ShowAllsystems = _showAllsys

            ' The index advances only for tabs that are kept, so the saved diagrams are numbered
            ' without gaps. With tabs A (no diagram), B and C, B is added at 0 and C at 1.
            Dim index As Integer = 0

            For Each ptab As TabPage In _sdoTab.TabPages

                Dim tItem As InstrumentDiagram = TryCast(ptab.Tag, InstrumentDiagram)
                ' A tab is skipped when it has no diagram, or when its diagram has no page to read
                ' shapes and z-order from.
                If tItem Is Nothing OrElse tItem.SdoPage Is Nothing Then
                    Continue For
                End If

                Dim item As InstrumentDiagram = instDiag.Add(index)
                index += 1
                With item
                    .TabName = tItem.TabName
                    ' An empty diagram name falls back to the tab caption, so every saved diagram
                    ' carries a name.
                    If String.IsNullOrEmpty(.TabName) Then
                        .TabName = ptab.Text
                    End If
                    .BlockCountX = tItem.BlockCountX
                    .BlockCountY = tItem.BlockCountY
                    .BackImagePath = tItem.BackImagePath
                    .BackImageLocation = tItem.BackImageLocation
                    .BackImageScale = tItem.BackImageScale
                    .FontHeight = tItem.FontHeight
                    .Orientation = tItem.Orientation
                    .Key = tItem.Key
                    ' Each SysItem is copied through Import. When its group shape is still on the
                    ' page, GroupPin is refreshed from that shape: the first function point's
                    ' location if it has any, otherwise the shape's Pin. If the key is not on the
                    ' page, the clone keeps whatever Import gave it.
                    For Each si As SysItem In tItem.SysItems
                        Dim clone As New SysItem
                        clone.Import(si)
                        If tItem.SdoPage.Shapes.Contains(si.GroupShapeKey) Then
                            Dim gps As SdoShape = tItem.SdoPage.Shapes.Item(si.GroupShapeKey)
                            If gps.FunctionPoints.Any Then
                                clone.GroupPin = gps.FunctionPoints.First.Location
                            Else
                                clone.GroupPin = gps.Pin
                            End If
                        End If
                        .SysItems.Add(clone)
                    Next

                    '中央集中コントローラー
                    Dim ctrls As IEnumerable(Of SdoShape) = _
                        tItem.SdoPage.Shapes.Where( _
                            Function(row As SdoShape) row.LayerKey = 30 AndAlso _
                                                     row.ShapeType = SdoShapeTypes.イメージ AndAlso _
                                                     Not row.Tag Is Nothing AndAlso TypeOf row.Tag Is FixedCentralController)
                    ' ctrls holds the image shapes on layer 30 whose Tag is a
                    ' FixedCentralController. The loop variable converts each one to
                    ' SdoImageShape.
                    For Each q As SdoImageShape In ctrls

                        Dim c As SdoImageShape = q
                        Dim ctrlItem As FixedCentralController = TryCast(c.Tag, FixedCentralController)
                        If Not ctrlItem Is Nothing Then
                            Dim itm As New CtrlItem
                            itm.Controller = ctrlItem
                            itm.Shape = c
                            item.Controllers.Add(itm)
                            ' Comments are matched to the controller shape by reference. The same
                            ' InstDiagComment objects are then added to the saved diagram rather
                            ' than copies.
                            Dim commnets As IEnumerable(Of InstDiagComment) = _
                                tItem.CtrlComments.Where(Function(row As InstDiagComment) row.OwnerShape Is c)
                            For Each instDiagComment As InstDiagComment In commnets
                                instDiagComment.OwnerShape = itm.Shape
                                item.CtrlComments.Add(instDiagComment)
                            Next
                        End If
                    Next
                    ' The shape lists are appended from the tab's diagram. The image-item pass
                    ' below finds entries of .Images by object reference, so it depends on these
                    ' being the same objects as in tItem.
                    .Rs485Shapes.AddRange(tItem.Rs485Shapes)
                    .UhShapes.AddRange(tItem.UhShapes)
                    .UVShapes.AddRange(tItem.UVShapes)
                    .ABShapes.AddRange(tItem.ABShapes)
                    .PipeShapes.AddRange(tItem.PipeShapes)
                    .UVDecoShapes.AddRange(tItem.UVDecoShapes)
                    .ABDecoShapes.AddRange(tItem.ABDecoShapes)
                    .UHDecoShapes.AddRange(tItem.UHDecoShapes)
                    .UserDecoShapes.AddRange(tItem.UserDecoShapes)
                    .Lines.AddRange(tItem.Lines)
                    .Curves.AddRange(tItem.Curves)
                    .Squares.AddRange(tItem.Squares)
                    .Circles.AddRange(tItem.Circles)
                    .Rounds.AddRange(tItem.Rounds)
                    .Texts.AddRange(tItem.Texts)
                    .Images.AddRange(tItem.Images)
                    .Legends.AddRange(tItem.Legends)
                    ' Z-order is read from the tab's live page, after all the shape lists have
                    ' been filled.
                    .SaveZOrders(tItem.SdoPage)

                    '画像系図登録

                    .ImageItems.Clear()
                    ' An image item is kept only if at least one of its shapes is among the saved
                    ' .Images. Only the shapes found there are registered, each with the item's
                    ' key and extension. For an item with shapes s1 (in .Images) and s2 (not),
                    ' only s1 is added, and an item with neither is dropped.
                    For Each imgItem As ImageItem In tItem.ImageItems
                        Dim inTargetDiaglam As Boolean = False

                        ' Nothing entries in an item's shape list are ignored. The search stops at
                        ' the first shape that is found.
                        For Each q As SdoImageShape In imgItem.Shapes
                            Dim d As SdoImageShape = q
                            If d IsNot Nothing Then
                                inTargetDiaglam = .Images.FirstOrDefault(Function(r) Object.ReferenceEquals(r, d)) IsNot Nothing
                                If inTargetDiaglam Then
                                    Exit For
                                End If
                            End If
                        Next

                        If inTargetDiaglam Then
                            For Each s As SdoImageShape In imgItem.Shapes
                                Dim sImage As SdoImageShape = .Images.FirstOrDefault(Function(sd) Object.ReferenceEquals(sd, s))
                                If sImage IsNot Nothing Then
                                    .AddImageItem(sImage, imgItem.ImegeKey, imgItem.Extension)
                                End If
                            Next
                        End If

                    Next

                End With
            Next
        End With

        ' The loop covers each TextTempIndex value from 0 through TitleComment inclusive. It
        ' imports one template per index from the matching _textTempList entry.
        For index As GlobalModule.TextTempIndex = 0 To GlobalModule.TextTempIndex.TitleComment
            instDiag.TextTemps(index).Import(_textTempList(index))
        Next

    End Sub

#End Region

    ''' <summary>
    ''' The frame offset is half the font height. At the legend's font height of 20 it is 10.
    ''' </summary>
    Private Function GetLegendFrameOffset(ByVal fontHeight As Single) As Double

        Return CDbl(fontHeight / 2)

    End Function

    ''' <summary>
    ''' Row height is 1.4 times the font height, giving 28 at a font height of 20.
    ''' </summary>
    Private Function GetLegendRowHeight(ByVal fontHeight As Single) As Double

        Return CDbl(fontHeight * 1.4)

    End Function

    ''' <summary>
    ''' Column left edges scale with the font height. At 20 they come out as CWiring 0, Label 320
    ''' and Size 440; any other column value gets 0.
    ''' </summary>
    Private Function GetLegendColLeft(ByVal col As InstDiagramConst.LegendCol, ByVal fontHeight As Single) As Double

        Dim ret As Double = 0
        Select Case col
            Case InstDiagramConst.LegendCol.CWiring
                ret = 0
            Case InstDiagramConst.LegendCol.Label
                ret = fontHeight * 16
            Case InstDiagramConst.LegendCol.Size
                ret = fontHeight * 22
        End Select

        Return ret

    End Function

    Private Function GetSizeLegend(ByVal age As GlobalModule.AgeNumber) As LegendDatas

        Dim ret As New LegendDatas(2, 5, 1)

        Dim cIndex As InstDiagramConst.LegendCol

        cIndex = InstDiagramConst.LegendCol.CWiring

        ' Each of the three columns gets a bold localized title.
        ret.Title(cIndex).Value = _langUty.GetString("D0113F0000")
        ret.Title(cIndex).IsBold = True

        cIndex = InstDiagramConst.LegendCol.Label

        ret.Title(cIndex).Value = _langUty.GetString("D0113F0005")
        ret.Title(cIndex).IsBold = True

        cIndex = InstDiagramConst.LegendCol.Size

        ret.Title(cIndex).Value = _langUty.GetString("D0113F0006")
        ret.Title(cIndex).IsBold = True

        cIndex = InstDiagramConst.LegendCol.CWiring

        ret.Details(cIndex, 0).Value = _langUty.GetString("D0113F0001")
        ret.Details(cIndex, 1).Value = _langUty.GetString("D0113F0002")
        ret.Details(cIndex, 2).Value = _langUty.GetString("D0113F0003")
        ret.Details(cIndex, 3).Value = _langUty.GetString("D0113F0004")

        cIndex = InstDiagramConst.LegendCol.Label

        ' The Label column's first three rows show the control-line names for the given age. The
        ' fourth row is the literal "A,B", and all four are blue.
        ret.Details(cIndex, 0).Value = GlobalModule.CtrlLineName(GlobalModule.LineType.ControlLine1, age)
        ret.Details(cIndex, 0).Color = Color.Blue
        ret.Details(cIndex, 1).Value = GlobalModule.CtrlLineName(GlobalModule.LineType.ControlLine2, age)
        ret.Details(cIndex, 1).Color = Color.Blue
        ret.Details(cIndex, 2).Value = GlobalModule.CtrlLineName(GlobalModule.LineType.ControlLine3, age)
        ret.Details(cIndex, 2).Color = Color.Blue
        ret.Details(cIndex, 3).Value = "A,B"
        ret.Details(cIndex, 3).Color = Color.Blue

        cIndex = InstDiagramConst.LegendCol.Size

        ' Only the Size column's rows 0 to 2 depend on the age, with the Standard age using
        ' different format keys and figures. Rows 3 to 5 are the same for every age.
        If age = GlobalModule.AgeNumber.Standard Then

            ' GetFmtStr places these figures into the placeholders of the localized format string,
            ' in the order given.
            ret.Details(cIndex, 0).Value = GetFmtStr("D0113F0009", "1.0", "1.5", "1000")
            ret.Details(cIndex, 1).Value = GetFmtStr("D0113F0007", "1.0-1.5", "1000", "2.0", "2000")
            ret.Details(cIndex, 2).Value = GetFmtStr("D0113F0009", "1.0", "1.5", "1000")
        Else
            ret.Details(cIndex, 0).Value = GetFmtStr("D0113F0007", "1.25", "1000", "2.0", "2000")
            ret.Details(cIndex, 1).Value = GetFmtStr("D0113F0007", "1.25", "1000", "2.0", "2000")
            ret.Details(cIndex, 2).Value = GetFmtStr("D0113F0009", "1.25", "2.0", "100")

        End If

        ret.Details(cIndex, 3).Value = GetFmtStr("D0113F0010", "0.5", "2.0", "500")
        ret.Details(cIndex, 4).Value = GetFmtStr("D0113F0011", "400")
        ret.Details(cIndex, 5).Value = GetFmtStr("D0113F0012", "200")

        ret.Footers(0).Value = _langUty.GetString("D0113F0013")
        ret.Footers(1).Value = _langUty.GetString("D0113F0014")

        ' Every layout metric is derived from this font height, so changing it rescales the frame
        ' offset, the row height and the column positions together.
        ret.FontHeight = 20
        ret.FrameOffset = GetLegendFrameOffset(ret.FontHeight)
        ret.RowHeight = GetLegendRowHeight(ret.FontHeight)

        ' The loop covers every LegendCol value, so a column added to the enum also needs a case
        ' in GetLegendColLeft or it sits at 0.
        For Each col As InstDiagramConst.LegendCol In [Enum].GetValues(GetType(InstDiagramConst.LegendCol))

            ret.ColLeft(col) = GetLegendColLeft(col, ret.FontHeight)

        Next

        Return ret

    End Function

    Private Function GetFmtStr(ByVal id As String, ByVal ParamArray args() As String) As String

        ' String.Format throws a FormatException if the localized string refers to more
        ' placeholders than arguments were passed.
        Return String.Format(_langUty.GetString(id), args)

    End Function

    ''' <summary>
    ''' 画像テンプレート初期化
    ''' </summary>
    Private Sub InitImageTemplate()

        ' The default subfolder is loaded first, and its entries are added with the third argument
        ' False. Its entries are not filtered by extension; anything GetImageTemplate cannot turn
        ' into an image is simply skipped.
        Dim defImageFolder As String = Path.Combine(_doc.ImageManager.ImageTempDirectory, _doc.ImageManager.ImageTempDefFolderName)

        If Directory.Exists(defImageFolder) Then

            Dim dMainDir As New DirectoryInfo(defImageFolder)
            Dim mainDirItem() As FileSystemInfo = dMainDir.GetFileSystemInfos()

            For Each mainitm As FileSystemInfo In mainDirItem

                Dim img As Image = _doc.ImageManager.GetImageTemplate(mainitm.FullName)
                If img IsNot Nothing Then

                    _imageTempViewer.Add(img, mainitm.FullName, False)
                End If

            Next

        End If

        Dim imageFolder As String = _doc.ImageManager.ImageTempDirectory

        If Directory.Exists(imageFolder) Then

            Dim dMainDir As New DirectoryInfo(imageFolder)
            Dim mainDirItem() As FileSystemInfo = dMainDir.GetFileSystemInfos()
            ' User templates in the top folder are listed oldest first by creation time, so newly
            ' added files appear after older ones.
            Dim orderedMainDirItem = mainDirItem.OrderBy(Function(f) f.CreationTime)

            For Each mainitm As FileSystemInfo In orderedMainDirItem

                ' Entries whose attributes are exactly Directory are skipped, and only .bmp, .jpg
                ' and .png files in any letter case are loaded. These entries are added with True.
                If mainitm.Attributes = FileAttributes.Directory Then
                    Continue For
                End If

                Select Case Path.GetExtension(mainitm.FullName).ToLower()
                    Case ".bmp", ".jpg", ".png"

                        Dim img As Image = _doc.ImageManager.GetImageTemplate(mainitm.FullName)
                        If img IsNot Nothing Then

                            _imageTempViewer.Add(img, mainitm.FullName, True)
                        End If
                End Select

            Next

        End If

        _imageTempViewer.RemoveButton = _deleteImageTmpBtn

    End Sub

    Private Sub _toolTab_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles _toolTab.Selecting

        ' Templates load lazily, on the first visit to the template tab. If the viewer is empty
        ' again later, for example after every template has been deleted, the next visit reloads
        ' the folders.
        If e.TabPage Is _templateTabPage AndAlso _imageTempViewer.ImagesCount = 0 Then

            InitImageTemplate()

        End If

    End Sub

    Private Sub _imageTempViewer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _imageTempViewer.MouseDown
        ' Nothing happens when no image can be obtained for the selected path, for example when
        ' nothing is selected.
        Dim img As Image = _sdoTool.GetImageFromPath(_imageTempViewer.SelectedImagePath)
        If img Is Nothing Then Return

        _sdoTool.doc = _doc

        If _sdoTool.ActivePage Is Nothing Then
            _sdoTool.ActivePage = _sdoActivePage

        End If

        _sdoTool.SdoWrapperActionMode = InstDiagramConst.SdoWrapperActionModeKeys.Normal

        ' Drag mode is started first. In "ToolBoxInput" mode, DoDragDrop blocks until the drop
        ' finishes, and then the mode is ended, the guide shape is cleared and the page is
        ' redrawn. In any other mode, drag mode is left running.
        _sdoTool.StartDragDropMode(img)

        If _sdoActivePage.OperationModeCustomShapeUniqueName = "ToolBoxInput" Then
            _imageTempViewer.DoDragDrop(img, DragDropEffects.All)
            _sdoTool.EndDragDropMode()
            _sdoTool.ClearGuideShape()
            _sdoActivePage.Draw()
        End If

    End Sub

    Private Sub _addImageTempBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _addImageTempBtn.Click

        Dim ofd As New OpenFileDialog

        ofd.FileName = ""
        ofd.Filter = "All File (*.bmp;*.jpg;*.png)|*.bmp;*.jpg;*.png|Image File (*.bmp;*.jpg;*.png)|*.bmp;*.jpg;*.png"

        If ofd.ShowDialog() = DialogResult.OK Then

            Dim imageFolder As String = _doc.ImageManager.ImageTempDirectory

            ' Multiselect is not set on the dialog, so FileNames normally holds just the chosen
            ' file. Each file is still checked on its own.
            For i As Integer = 0 To ofd.FileNames.Count - 1

                Dim priPicPath As String = ofd.FileNames(i)
                Select Case Path.GetExtension(priPicPath).ToLower()
                    Case ".bmp", ".jpg", ".png"

                        Dim fileName As String
                        fileName = Path.GetFileName(priPicPath)

                        Dim copyPath As String = Path.Combine(imageFolder, fileName)
                        '同じ名称の写真ファイルが存在している場合
                        If File.Exists(copyPath) Then
                            ' A file whose name already exists in the template folder is not
                            ' copied. A message naming it is shown instead.
                            MessageBox.Show( _
                                ResourceUtility.GetInstance().GetString("D0121M0000").Replace("$1", fileName), _
                                Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Else
                            Try
                                ' The image is opened only to prove it can be loaded. It is
                                ' disposed at once so the source file is not held. A file that
                                ' fails to load is reported and skipped.
                                Using checkImage As Image = Image.FromFile(priPicPath)
                                End Using
                            Catch ex As Exception

                                MessageBox.Show( _
                                    ResourceUtility.GetInstance().GetString("D0121M0004").Replace("$1", fileName), _
                                    Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Continue For
                            End Try
                            ' The template folder is created only when the first valid file is
                            ' about to be copied into it.
                            If Not Directory.Exists(imageFolder) Then
                                Directory.CreateDirectory(imageFolder)
                            End If
                            ' The copy does not overwrite, which holds because the target's
                            ' existence was checked above.
                            File.Copy(priPicPath, copyPath)
                            Dim copyImage As Image = _doc.ImageManager.GetImageTemplate(copyPath)
                            _imageTempViewer.Add(copyImage, copyPath, True)
                        End If
                End Select

            Next

        End If
    End Sub

    Private Sub _deleteImageTmpBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _deleteImageTmpBtn.Click

        Dim currImagepath As String = _imageTempViewer.SelectedImagePath
        If String.IsNullOrEmpty(currImagepath) Then Return

        ' The confirmation defaults to Cancel (Button2). Declining it returns focus to the viewer
        ' and leaves the template untouched.
        If MessageBox.Show(Me, ResourceUtility.GetInstance().GetString("D0121M0001"), Me.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.OK Then
            _imageTempViewer.Focus()
            Return
        End If

        ' The template is removed from the viewer and the image manager before its file is
        ' deleted.
        _imageTempViewer.RemoveCurrentImage()
        _doc.ImageManager.RemoveImageTemplate(currImagepath)
        File.Delete(currImagepath)

    End Sub

    Private Sub _tree_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles _tree.ItemDrag

        If e.Item Is Nothing Then Return

        Dim node As TreeNode = CType(e.Item, TreeNode)

        ' Only nodes tagged with an InputModeTypes value start a drag. Any other node is ignored.
        If node Is Nothing OrElse node.Tag Is Nothing OrElse Not TypeOf node.Tag Is GlobalModule.InputModeTypes Then Return

        _sdoTool.doc = _doc

        If _sdoTool.ActivePage Is Nothing Then
            _sdoTool.ActivePage = _sdoActivePage

        End If

        ' The tubing system is looked up on the parent node first, then on the grandparent. The
        ' floor, ventilator and ERV kit are read from the parent's tag and stay Nothing when it is
        ' of another type.
        Dim tubSys As TubingSystem = TryCast(node.Parent.Tag, TubingSystem)
        If tubSys Is Nothing AndAlso Not node.Parent.Parent Is Nothing Then
            tubSys = TryCast(node.Parent.Parent.Tag, TubingSystem)
        End If

        Dim floorItem As Floor = TryCast(node.Parent.Tag, Floor)

        Dim ventListCode As String = "Ventilators"

        ' First throws when no tubing system has the text "Ventilators", so the document must
        ' hold one before a symbol can be dragged.
        Dim upSys As TubingSystem = (From row As TubingSystem In _doc.TubingSystems Where row.Text = ventListCode).First

        Dim vent As Ventilator = TryCast(node.Parent.Tag, Ventilator)

        Dim kit As ERVKit = TryCast(node.Parent.Tag, ERVKit)

        Dim funcPoints As List(Of SdoFunctionPoint) = New List(Of SdoFunctionPoint)
        ' CheckGetObject decides whether a symbol can be built and fills funcPoints. If it returns
        ' False, no shape is prepared.
        If CheckGetObject(tubSys, floorItem, upSys, vent, kit, funcPoints) Then

            Dim item As New SysItem

            Dim itType As GlobalModule.InputModeTypes = CType(node.Tag, GlobalModule.InputModeTypes)

            Dim dataLayers As List(Of Integer) = New List(Of Integer)
            GetDataLayers(itType, dataLayers, tubSys, floorItem, item)
            Dim cpsys As SdoShapeCollection = New SdoShapeCollection(Nothing)
            Dim target As SdoShapeList = New SdoShapeList()
            ' The symbol's shapes are copied into a standalone collection with no page. They are
            ' grouped there, and the group is tagged with the new SysItem so the dropped shape
            ' carries its item.
            CopyDiaglamShape(cpsys, target, dataLayers, tubSys, upSys, vent, kit, item)

            Dim gp As SdoGroupShape = cpsys.AddGroup(target, -1)
            gp.Tag = item

            ' The function points are attached to the group so they travel with the dragged
            ' symbol.
            For Each func As SdoFunctionPoint In funcPoints
                gp.FunctionPoints.Add(func)
            Next

            _sdoTool.SdoWrapperActionMode = InstDiagramConst.SdoWrapperActionModeKeys.Normal
            _sdoTool.StartDragDropMode(cpsys)
        End If

        ' This block runs whether or not a symbol was prepared. In "ToolBoxInput" mode it performs
        ' the blocking drag, then ends drag mode, clears the guide shape and redraws.
        If _sdoActivePage.OperationModeCustomShapeUniqueName = "ToolBoxInput" Then
            _tree.DoDragDrop(e.Item, DragDropEffects.All)
            _sdoTool.EndDragDropMode()
            _sdoTool.ClearGuideShape()
            _sdoActivePage.Draw()
        End If

    End Sub
End Class
