' Builds the text labels and geometry helpers used when a tubing system drawing is exported to
' CAD. Tree helpers walk CadUnitLinkTree nodes to order children, find a connecting tube and pick
' a connection point on a shape, recursing through GetNonTubeOutItemList to count or locate indoor
' units below a node. The text builders gather a list of strings per object and add each line with
' AddText at the origin, so the line's Width and Height are known. They then compute its Pin from
' the anchor point, the shape height and those measurements, and call Refresh. Layout values such
' as OneRowHeight, XOffset and DiagramTypes come from ConstructionParam, which SetupDiagramParam
' configures.
#Region "Imports"

Imports System.Text
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports Belnedex.Win.Drawing
Imports MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.TubingSystemDrawing

#End Region


Partial Public Class CadDataExportPage

#Region "Constant-Key Definitions"
#End Region

    ''' <summary>
    ''' Returns the nodes to visit after the given node, chosen by the node's ObjectType. A node
    ''' whose SystemObject is none of the eight type checks below yields an empty list.
    ''' ObjectTypeKeys.分岐菅 and ヘッダー nodes keep every out item, and any other node keeps only its
    ''' first out item.
    ''' </summary>
    Private Shared Function GetNextItemListLC(ByVal node As CadUnitLinkTree.CadNode) As Generic.List(Of CadUnitLinkTree.CadNode)
        Dim result As New Generic.List(Of CadUnitLinkTree.CadNode)
        Dim unit As OutdoorUnit = TryCast(node.SystemObject, OutdoorUnit)
        If Not unit Is Nothing Then
            Dim shape As SdoShape = unit.Shape
        Else
            Dim indoorItem As IndoorUnit = TryCast(node.SystemObject, IndoorUnit)
            If Not indoorItem Is Nothing Then
                Dim shape As SdoShape = indoorItem.Shape
            Else
                Dim branchItem = TryCast(node.SystemObject, Branch)
                If Not branchItem Is Nothing Then
                    Dim shape As SdoShape = branchItem.Shape
                Else
                    Dim header = TryCast(node.SystemObject, HeaderJoint)
                    If Not header Is Nothing Then
                        Dim shape As SdoShape = header.Shape
                    Else
                        Dim fs = TryCast(node.SystemObject, FlowSelector)
                        If Not fs Is Nothing Then
                            Dim shape As SdoShape = fs.Shape
                        Else
                            Dim red = TryCast(node.SystemObject, Reducer)
                            If Not red Is Nothing Then
                                Dim shape As SdoShape = red.Shape
                            Else
                                Dim tubeItem = TryCast(node.SystemObject, Tube)
                                If Not tubeItem Is Nothing Then
                                    Dim shape As SdoShape = tubeItem.Shape
                                Else
                                    Dim sv = TryCast(node.SystemObject, ShutoffValve)
                                    If Not sv Is Nothing Then
                                        Dim shape As SdoShape = sv.Shape
                                    Else
                                        Return result
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Children with no header-group indoor units below them are appended, and the others are
        ' inserted at the front, so later ones end up ahead of earlier ones. Example: out items A
        ' (count 0), B (count 2), C (count 1) give [A], then [B, A], then [C, B, A].
        If node.ObjectType = ObjectTypeKeys.分岐菅 Then
            For Each it In node.OutItems
                If CadDataExportPage.GetHeaderIuCount(it) = 0 Then
                    result.Add(it)
                Else
                    result.Insert(0, it)
                End If
            Next
        ElseIf node.ObjectType = ObjectTypeKeys.ヘッダー Then
            For Each it In node.OutItems
                If CadDataExportPage.GetHeaderIuCount(it) = 0 Then
                    result.Add(it)
                Else
                    result.Insert(0, it)
                End If
            Next
        Else
            ' A node with no out items gives an empty list rather than failing on OutItems(0).
            If node.OutItems.Count > 0 Then
                result.Add(node.OutItems(0))
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Looks for an ObjectTypeKeys.配管 out item of startObj whose first out item is exactly endObj.
    ''' The list holds at most that one tube and is empty when no tube links the two nodes directly.
    ''' </summary>
    Private Function GetTubeList(ByVal startObj As CadUnitLinkTree.CadNode, ByVal endObj As CadUnitLinkTree.CadNode) As Generic.List(Of CadUnitLinkTree.CadNode)
        Dim result As Generic.List(Of CadUnitLinkTree.CadNode) = New Generic.List(Of CadUnitLinkTree.CadNode)

        For Each item As CadUnitLinkTree.CadNode In startObj.OutItems
            ' The Count check comes before OutItems(0) so that a tube with no out items is skipped
            ' instead of indexed.
            If (item.ObjectType = ObjectTypeKeys.配管) AndAlso Not item.OutItems.Count = 0 AndAlso item.OutItems(0) Is endObj Then
                result.Add(item)
                Exit For

            End If
        Next item

        Return result
    End Function

    ''' <summary>
    ''' Maps a connection index to a point on the node's shape from sysShapeDic. A node without an
    ''' entry gives (0,0), and any object type not handled below gives the shape's Pin.
    ''' </summary>
    Private Function GetPoint(ByVal sysShapeDic As Generic.Dictionary(Of CadUnitLinkTree.CadNode, SdoShape), ByVal item As CadUnitLinkTree.CadNode, ByVal index As Integer) As SdoPoint
        If sysShapeDic.ContainsKey(item) Then
            ' Select Case True takes the first case that holds. A node matching the branch case
            ' never reaches the flow selector or shutoff valve tests.
            Select Case True
                Case item.ObjectType = ObjectTypeKeys.分岐菅
                    ' Only a branch with exactly one in item remaps indexes; branches with other
                    ' in-item counts read FunctionPoints(index) directly.
                    If item.InItems.Count = 1 Then
                        ' For a triple branch, indexes 0, 1 and 2 map to function points 1, 2 and
                        ' 3, and any other index falls back to point 0.
                        If CType(item.SystemObject, Branch).Direction = GlobalModule.ManualBranchDirectionKeys.Triple Then
                            Select Case index
                                Case 0
                                    Return sysShapeDic(item).FunctionPoints(1).Location
                                Case 1
                                    Return sysShapeDic(item).FunctionPoints(2).Location
                                Case 2
                                    Return sysShapeDic(item).FunctionPoints(3).Location
                                Case Else
                                    Return sysShapeDic(item).FunctionPoints(0).Location
                            End Select
                        Else
                            ' For other directions the order is reversed: index 0 reads point 2, 1
                            ' reads point 1, 2 reads point 0, and any other index gives (0,0).
                            Select Case index
                                Case 0
                                    Return sysShapeDic(item).FunctionPoints(2).Location
                                Case 1
                                    Return sysShapeDic(item).FunctionPoints(1).Location
                                Case 2
                                    Return sysShapeDic(item).FunctionPoints(0).Location
                                Case Else
                                    Return New SdoPoint(0.0, 0.0)
                            End Select
                        End If
                    End If
                    Return sysShapeDic(item).FunctionPoints(index).Location
                Case item.ObjectType = ObjectTypeKeys.ヘッダー
                    ' Headers, flow selectors and shutoff valves skip function point 0, so index 2
                    ' reads FunctionPoints(3).
                    Return sysShapeDic(item).FunctionPoints(index + 1).Location
                Case GetMoreThanOneFS(item)
                    Return sysShapeDic(item).FunctionPoints(index + 1).Location
                Case GetIsSingleFS(item)
                    Return sysShapeDic(item).FunctionPoints(index + 1).Location
                Case item.ObjectType = ObjectTypeKeys.シャットオフバルブ
                    Return sysShapeDic(item).FunctionPoints(index + 1).Location
                Case Else
                    Return sysShapeDic(item).Pin
            End Select
        End If

        Return New SdoPoint(0.0, 0.0)
    End Function

    ''' <summary>
    ''' Compares y with the threshold 2770 minus OneRowHeight: above it gives 1, below it gives 2,
    ''' and exactly equal gives 0. Example: with OneRowHeight 1000 the threshold is 1770, so y =
    ''' 2000 gives 1 and y = 1500 gives 2.
    ''' </summary>
    Private Shared Function GetNowRow(ByVal y As Double) As Integer
        Select Case True
            Case y > 2770 - CadDataExportPage.ConstructionParam.OneRowHeight
                Return 1
            Case y < 2770 - CadDataExportPage.ConstructionParam.OneRowHeight
                Return 2
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' True only for flow selector nodes that have no master, a master that is not multi, or a
    ''' master with BranchCount of 1. Any other node gives False.
    ''' </summary>
    Private Shared Function GetIsSingleFS(ByVal item As CadUnitLinkTree.CadNode) As Boolean
        Dim result As Boolean = False

        Dim fs As FlowSelector = TryCast(item.SystemObject, FlowSelector)
        If Not fs Is Nothing Then
            If fs.Master Is Nothing _
            OrElse fs.Master.IsMulti = False _
            OrElse fs.Master.BranchCount = 1 Then
                result = True
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' True for a flow selector whose master is multi with more than one branch. Otherwise it is
    ''' True when the connection reports more than one indoor unit below the selector. A selector
    ''' with no master can satisfy both this test and GetIsSingleFS.
    ''' </summary>
    Private Shared Function GetMoreThanOneFS(ByVal item As CadUnitLinkTree.CadNode) As Boolean
        Dim result As Boolean = False
        Dim fs As FlowSelector = TryCast(item.SystemObject, FlowSelector)
        If Not fs Is Nothing Then
            If Not fs.Master Is Nothing AndAlso fs.Master.IsMulti AndAlso fs.Master.BranchCount > 1 Then
                result = True
            ElseIf fs.OwnerCollection.TubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing).Count > 1 Then
                result = True
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' The same count of indoor units below the item, applied to shutoff valves. Any other node
    ''' gives False.
    ''' </summary>
    Private Shared Function GetMoreThanOneSV(ByVal item As CadUnitLinkTree.CadNode) As Boolean
        Dim result As Boolean = False
        Dim sv As ShutoffValve = TryCast(item.SystemObject, ShutoffValve)
        If Not sv Is Nothing AndAlso sv.OwnerCollection.TubingSystem.Connection.GetBottomConnectedIndoorUnits(sv, Nothing).Count > 1 Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' Recursively searches the non-tube descendants for an indoor unit pin. The result is (0,0)
    ''' when nothing is found, and (0,0) candidates are ignored.
    ''' </summary>
    Private Shared Function GetIndoorUnitMinPoint(item As CadUnitLinkTree.CadNode) As SdoPoint
        Dim result As New SdoPoint
        For Each itItem In CadUnitLinkTree.GetNonTubeOutItemList(item)
            Dim min As New SdoPoint
            If itItem.ObjectType = ObjectTypeKeys.室内機 Then
                min = CType(CType(itItem.SystemObject, IndoorUnit).Shape, SdoShape).Pin
                ' Y is rounded by CLng and integer-divided into bands of 200, so 650 becomes 3.
                ' Recursive results are already banded, so all compared values share this scale.
                min.Y = CLng(min.Y) \ 200L
            Else
                min = CadDataExportPage.GetIndoorUnitMinPoint(CType(itItem, CadUnitLinkTree.CadNode))
            End If
            If min.X <> 0.0# OrElse min.Y <> 0.0# Then
                ' Keeps the candidate with the largest banded Y and breaks ties with the smaller
                ' X. Example: (500, 3) replaces (800, 2), and (400, 3) then replaces (500, 3).
                If (result.X = 0.0# AndAlso result.Y = 0.0#) OrElse (result.Y < min.Y OrElse (result.Y = min.Y AndAlso result.X > min.X)) Then
                    result = min
                End If
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Counts indoor units at any depth of non-tube nodes whose GroupControl is Header.
    ''' GetNextItemListLC uses this count to move such subtrees to the front.
    ''' </summary>
    Private Shared Function GetHeaderIuCount(item As CadUnitLinkTree.CadNode) As Integer
        Dim result As Integer = 0
        For Each itItem In CadUnitLinkTree.GetNonTubeOutItemList(item)
            If itItem.ObjectType = ObjectTypeKeys.室内機 Then
                If CType(itItem.SystemObject, IndoorUnit).GroupControl = GlobalModule.GroupControlStats.Header Then
                    result += 1
                Else
                    result += 0
                End If
            Else
                result += CadDataExportPage.GetHeaderIuCount(CType(itItem, CadUnitLinkTree.CadNode))
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Adds one for each ObjectTypeKeys.分岐菅 child plus the recursive counts from every non-indoor
    ''' child. Example: node → branch → indoor unit gives 1 + 0 = 1.
    ''' </summary>
    Private Shared Function GetCountToIndoorUnit(ByVal item As CadUnitLinkTree.CadNode) As Integer
        Dim result As Integer = 0
        For Each itItem In CadUnitLinkTree.GetNonTubeOutItemList(item)
            If itItem.ObjectType = ObjectTypeKeys.室内機 Then
                ' Meeting an indoor unit child returns 0 at once and discards anything already
                ' counted from earlier siblings.
                Return 0
            ElseIf itItem.ObjectType = ObjectTypeKeys.分岐菅 Then
                result += 1
                result += CadDataExportPage.GetCountToIndoorUnit(CType(itItem, CadUnitLinkTree.CadNode))
            Else
                result += CadDataExportPage.GetCountToIndoorUnit(CType(itItem, CadUnitLinkTree.CadNode))
            End If
        Next
        Return result
    End Function

    Public Sub SetupDiagramParam(ByVal type As DiagramTypes)
        ' Configures the shared ConstructionParam, whose OneRowHeight, XOffset and DiagramTypes
        ' the layout code in this class reads.
        ConstructionParam.Setup(type)
    End Sub

    Private Sub CreateText(ByVal page As SdoPage, _
               ByVal systemItem As ISystemObject, _
               ByVal shape As SdoShape, _
               ByVal layerKey As String)
        ' Forwards the shape's Pin and Height to the point-based overload.
        CreateText(page, systemItem, New SdoPoint(shape.Pin.X, shape.Pin.Y), shape.Height, layerKey)
    End Sub
    ''' <summary>
    ''' システムオブジェクトの図形テキストを作成する
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="systemItem"></param>
    ''' <param name="pt"></param>
    ''' <param name="shapeHeight"></param>
    ''' <param name="layerKey"></param>
    Private Function CreateText(ByVal page As SdoPage, _
                                ByVal systemItem As ISystemObject, _
                                ByVal pt As SdoPoint, _
                                ByVal shapeHeight As Double, _
                                ByVal layerKey As String) As SdoTextShape
        ' Stays Nothing when systemItem is Nothing or no text line is produced; otherwise it holds
        ' the last placed line.
        Dim result As SdoTextShape = Nothing
        ' indexOut is set only for outdoor units, where its parity selects how far above the shape
        ' the text starts.
        Dim indexOut As Integer = 0
        If Not systemItem Is Nothing Then
            Dim systemText As New Generic.List(Of String)
            Dim outUnit As OutdoorUnit = TryCast(systemItem, OutdoorUnit)
            If Not outUnit Is Nothing Then
                indexOut = outUnit.IndexOf
                ' An outdoor unit's detail name takes priority, and the model name is used only
                ' when the detail name is empty and a master exists.
                If outUnit.DetailName.Length > 0 Then
                    systemText.Add(outUnit.DetailName)
                Else
                    If Not outUnit.Master Is Nothing Then
                        systemText.Add(outUnit.GetModelName)
                    End If
                End If
            Else
                Dim branchItem As Branch = TryCast(systemItem, Branch)
                If Not branchItem Is Nothing Then
                    ' The setting is read from the page's own _systemItem document. When it is
                    ' off, one empty line is still added, so a text shape is created for the
                    ' branch.
                    If Me._systemItem.Document.Properties.ShowBranchName Then
                        If branchItem.Name.Length > 0 Then
                            systemText.Add(branchItem.Name)
                        End If
                        If Not branchItem.Master Is Nothing Then
                            systemText.Add(branchItem.Master.ModelName)
                        End If
                    Else
                        systemText.Add("")
                    End If
                Else
                    Dim header As HeaderJoint = TryCast(systemItem, HeaderJoint)
                    If Not header Is Nothing Then
                        If header.Name.Length > 0 Then
                            systemText.Add(header.Name)
                        End If
                        If Not header.Master Is Nothing Then
                            systemText.Add(header.Master.Model)
                        End If
                    Else
                        Dim fs As FlowSelector = TryCast(systemItem, FlowSelector)
                        If Not fs Is Nothing Then
                            If fs.Name.Length > 0 Then
                                systemText.Add(fs.Name)
                            End If
                            If Not fs.Master Is Nothing Then
                                systemText.Add(fs.Master.Model)
                                ' The room name is shown only when the flow selector has a master.
                                If fs.RoomName.Length > 0 Then
                                    systemText.Add(fs.RoomName)
                                End If
                            End If
                        Else
                            ' Types not matched above, including indoor units, add no lines; the
                            ' loop below is then skipped and Nothing is returned.
                            Dim pmv As PmvKit = TryCast(systemItem, PmvKit)
                            If Not pmv Is Nothing AndAlso pmv.Master IsNot Nothing Then
                                systemText.Add(pmv.Master.Model)
                            End If

                        End If
                    End If
                End If
            End If

            Dim index As Integer = 0
            Dim oldObj As SdoShape = Nothing
            For Each s As String In systemText
                Dim ptText As New SdoPoint

                ' Each line is first added at the origin so that its measured Width and Height can
                ' feed the position computed next.
                result = CType(Me.AddText(page, s, layerKey, New SdoPoint(0.0, 0.0)), SdoTextShape)
                If TypeOf systemItem Is IndoorUnit Then
                    ptText = New SdoPoint(pt.X, pt.Y - shapeHeight - (index * 31))
                ElseIf TypeOf systemItem Is OutdoorUnit Then
                    If indexOut Mod 2 = 0 Then
                        ptText = New SdoPoint(pt.X - result.Width / 2.0, pt.Y + shapeHeight / 2.0 + result.Height + ((systemText.Count - 1 - index) * 31))
                    Else
                        ptText = New SdoPoint(pt.X - result.Width / 2.0, pt.Y + shapeHeight / 2.0 + result.Height * 2.0 + ((systemText.Count - 1 - index) * 31))
                    End If
                ElseIf TypeOf systemItem Is PmvKit Then
                    ' PMV kit text ends 10 units left of pt and is raised by half a text height.
                    ptText = New SdoPoint(pt.X - result.Width - 10, pt.Y + result.Height / 2.0)
                ElseIf TypeOf systemItem Is FlowSelector Then
                    ' Only the first flow selector line is centred below the shape. Each later
                    ' line is set at the previous line's pin, one of that line's heights lower.
                    If oldObj Is Nothing Then
                        ptText = New SdoPoint(pt.X - result.Width / 2.0, pt.Y - shapeHeight / 2.0 - (index * 31))
                    Else
                        ptText = New SdoPoint(oldObj.Pin.X, oldObj.Pin.Y - oldObj.Height)
                    End If
                Else
                    ' Remaining types centre each line below the shape and step down 31 units per
                    ' line.
                    ptText = New SdoPoint(pt.X - result.Width / 2.0, pt.Y - shapeHeight / 2.0 - (index * 31))
                End If

                result.Pin = ptText
                result.Refresh()
                ' Remembers the placed line for the flow selector stacking on the next pass.
                oldObj = result
                index += 1
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' 室内機の図形テキスト（品名・型式）を作成します。
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="iu"></param>
    ''' <param name="pt"></param>
    ''' <param name="shapeHeight"></param>
    ''' <remarks></remarks>
    Private Function CreateIndoorUnitText( _
                ByVal page As SdoPage, _
                ByVal iu As IndoorUnit, _
                ByVal pt As SdoPoint, _
                ByVal shapeHeight As Double) As SdoTextShape
        ' Builds the indoor unit label lines: drawing number, model name and room name, then
        ' optional capacity comments and a cooling-only note. The last placed text shape is
        ' returned.
        Dim sys As TubingSystem = iu.TubingSystem
        Dim result As SdoTextShape = Nothing
        Dim textList As New SdoShapeList
        Dim systemText As New Generic.List(Of String)

        If iu IsNot Nothing Then
            ' An empty drawing number is replaced by a single space, so the first line is still
            ' created and the lines below keep their slots.
            systemText.AddRange(CreateTextLength(If(iu.DrawingNumber.Length > 0, iu.DrawingNumber, " "), 210.0))
            ' Large PAC units show the tubing system's PAC model name, with a line break inserted
            ' before each "/" so every part starts a new line.
            If iu.IsLargePAC Then
                ' Then set Pac Unit Model Name by the largePAC Setting.
                systemText.AddRange(CreateTextLength(iu.TubingSystem.LargePACDetail.PACModelName.Replace("/", vbCrLf & "/"), 210.0))
            Else
                systemText.AddRange(CreateTextLength(If(iu.Master(False) Is Nothing, "", iu.Master(False).ModelName), 210.0))
            End If
            systemText.AddRange(CreateText(iu.RoomName, 10))

            Dim index As Integer = 0
            Dim ptAnchor As New SdoPoint
            ' -20000 is a sentinel meaning the construction-list margin is not yet computed. Once
            ' computed, it drops by one text height per line.
            Dim firstMargin As Double = -20000
            For Each s As String In systemText
                result = CType(Me.AddText(page, s, CadDataExportPage.IndoorUnitTextLayerName, New SdoPoint(0.0, 0.0)), SdoTextShape)
                If ConstructionParam.DiagramTypes = DiagramTypes.ConstructionList Then
                    If firstMargin < -10000 Then
                        Dim textCount As Integer = systemText.Count

                        ' LC and RAC systems reserve two extra lines. Other systems reserve one
                        ' line per enabled capacity setting, matching the comments that may be
                        ' added below.
                        If Me._systemItem.IsLC OrElse Me._systemItem.IsRAC Then
                            textCount += 2
                        Else
                            textCount += If(sys.OwnerCollection.Document.Properties.ShowRatedCapacity, 1, 0)
                            textCount += If(sys.OwnerCollection.Document.Properties.ShowRquiredCapacity, 1, 0)
                            textCount += If(sys.OwnerCollection.Document.Properties.ShowCorrectedCapacity, 1, 0)
                            textCount += If(sys.OwnerCollection.Document.Properties.ShowCapabillities, 1, 0)
                        End If

                        ' Example: 3 text lines and 2 reserved lines give (4 + 2.5 - 1) × H =
                        ' 5.5H. The first line sits 5.5H above pt.Y and the next one 4.5H above
                        ' it.
                        firstMargin = ((8 * 0.5 + textCount * 0.5) - 1) * result.Height
                    End If
                    ptAnchor = New SdoPoint(pt.X, pt.Y + firstMargin)
                    firstMargin -= result.Height
                ElseIf ptAnchor.IsZero Then
                    ptAnchor = New SdoPoint(pt.X, pt.Y - shapeHeight)
                Else
                    ptAnchor = New SdoPoint(ptAnchor.X, ptAnchor.Y - result.Height)
                End If
                result.Pin = ptAnchor
                result.Refresh()

                textList.Add(result)
                index += 1
            Next
            ' Capacity comments are appended from the last anchor, in the order rated, required,
            ' corrected, capabilities. This happens only for masters that are neither LC nor RAC.
            If iu.Master(False) IsNot Nothing AndAlso Not iu.Master(False).isLC AndAlso Not iu.Master(False).isRAC Then
                Dim rated As Boolean = sys.OwnerCollection.Document.Properties.ShowRatedCapacity
                Dim required As Boolean = sys.OwnerCollection.Document.Properties.ShowRquiredCapacity
                Dim corrected As Boolean = sys.OwnerCollection.Document.Properties.ShowCorrectedCapacity
                Dim capabilty As Boolean = sys.OwnerCollection.Document.Properties.ShowCapabillities
                If rated Then
                    CreateIndoorUnitComment(page, ptAnchor, result, iu, TubingSystemDrawing.UnitCommentKeys.RatedCapacity, textList)
                End If
                If required Then
                    CreateIndoorUnitComment(page, ptAnchor, result, iu, TubingSystemDrawing.UnitCommentKeys.RequiredCapacity, textList)
                End If
                If corrected Then
                    CreateIndoorUnitComment(page, ptAnchor, result, iu, TubingSystemDrawing.UnitCommentKeys.CorrectedCapacity, textList)
                End If
                If capabilty Then
                    CreateIndoorUnitComment(page, ptAnchor, result, iu, TubingSystemDrawing.UnitCommentKeys.Capabilities, textList)
                End If
            End If
            If iu.IsCoolingOnly Then
                ' Cooling Only
                result = CType(Me.AddText(page, "Cooling Only", CadDataExportPage.IndoorUnitTextLayerName, ptAnchor), SdoTextShape)
                ' The cooling-only note is placed one text height below the anchor.
                ptAnchor.Y -= result.Height
                result.Pin = ptAnchor
                result.Refresh()
                textList.Add(result)
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' 室内機テキストの行数
    ''' </summary>
    ''' <param name="iu"></param>
    ''' <returns></returns>
    Private Function GetIndoorUnitTextLineCount(ByVal iu As IndoorUnit) As Integer
        ' Counts the label lines for an indoor unit, returning 0 when the unit or its tubing
        ' system is missing. The drawing number and room name count only when non-empty. Example:
        ' a master, drawing number "A1", an empty room name, two enabled capacity settings and
        ' cooling only give 1 + 1 + 2 + 1 = 5.
        If iu Is Nothing Then Return 0
        Dim ts As TubingSystem = iu.TubingSystem
        If ts Is Nothing Then Return 0
        Dim result As Integer = 0
        If Not iu.Master(False) Is Nothing Then result += 1
        If iu.DrawingNumber.Length > 0 Then
            result += 1
        End If
        If iu.RoomName.Length > 0 Then
            result += 1
        End If
        If iu.Master(False) IsNot Nothing AndAlso Not iu.Master(False).isLC AndAlso Not iu.Master(False).isRAC Then
            If ts.OwnerCollection.Document.Properties.ShowRatedCapacity Then
                result += 1
            End If
            If ts.OwnerCollection.Document.Properties.ShowRquiredCapacity Then
                result += 1
            End If
            If ts.OwnerCollection.Document.Properties.ShowCorrectedCapacity Then
                result += 1
            End If
            If ts.OwnerCollection.Document.Properties.ShowCapabillities Then
                result += 1
            End If
        End If

        If iu.IsCoolingOnly Then
            result += 1
        End If

        Return result
    End Function

#Region "LeakDetector IF Box"
    ''' <summary>
    ''' Walks upstream through in items and returns the first FlowSelector reached. It recurses
    ''' through tubes, and reaching a Branch or HeaderJoint ends the search with Nothing. Nothing
    ''' entries and other types are skipped. A tube whose upstream walk finds no flow selector lets
    ''' the loop continue with the next in item.
    ''' </summary>
    Private Function GetInItemFirstFlowSelector(ByVal obj As ISystemObject) As ISystemObject
        For Each item As Object In obj.InItems
            If item Is Nothing Then Continue For
            If TypeOf item Is FlowSelector Then
                Return CType(item, FlowSelector)
            ElseIf TypeOf item Is Branch Then
                Return Nothing
            ElseIf TypeOf item Is HeaderJoint Then
                Return Nothing
            ElseIf TypeOf item Is Tube Then
                Dim fs As ISystemObject = GetInItemFirstFlowSelector(CType(item, ISystemObject))
                If TypeOf fs Is FlowSelector Then Return fs
            End If
        Next
        Return Nothing
    End Function
    Private Function CreateLeakDetectorIFText(ByVal page As SdoPage, _
        ByVal ldif As LeakDetectorIF, _
        ByVal pt As SdoPoint, _
        ByVal shapeHeight As Double) As SdoTextShape
        ' Builds the leak detector interface label: an empty first line, the model name, then
        ' either an announcement-mode resource string or the room name.
        Dim sys As TubingSystem = ldif.TubingSystem
        Dim result As SdoTextShape = Nothing
        Dim textList As New SdoShapeList
        Dim systemText As New Generic.List(Of String)

        If ldif IsNot Nothing Then
            ' The empty first line takes the top slot, so the model name sits one text height
            ' lower.
            systemText.Add("")

            systemText.AddRange(CreateTextLength(If(ldif.Master Is Nothing, "", ldif.Master.ModelName), 210.0))
            If ldif.IsAnnouncementMode Then
                ' In announcement mode the room name is replaced by a localized string looked up
                ' by its resource key.
                systemText.Add(ResourceUtility.GetInstance().GetString("D0001F1496"))
            Else
                systemText.AddRange(CreateText(ldif.RoomName, 10))
            End If

            Dim ptAnchor As New SdoPoint
            For Each s As String In systemText
                result = CType(Me.AddText(page, s, CadDataExportPage.IndoorUnitTextLayerName, New SdoPoint(0.0, 0.0)), SdoTextShape)
                Dim ptText As New SdoPoint()
                ' The first line goes one shape height below pt, and each later line one text
                ' height below the previous pin. The last line is returned.
                If ptAnchor.IsZero Then
                    ptText = New SdoPoint(pt.X, pt.Y - shapeHeight)
                Else
                    ptText = New SdoPoint(ptAnchor.X, ptAnchor.Y - result.Height)
                End If
                result.Pin = ptText
                result.Refresh()
                ptAnchor = New SdoPoint(ptText.X, ptText.Y)
                textList.Add(result)
            Next
        End If
        Return result
    End Function
#End Region

#Region "Ventilator text"
    Private Function CreateVentilatorText(ByVal page As SdoPage, _
        ByVal venti As Ventilator, _
        ByVal pt As SdoPoint, _
        ByVal shapeHeight As Double) As SdoTextShape
        ' Ventilator labels stack the drawing number (a space when empty), the model name and the
        ' room name below the shape, one text height apart. The last line is returned.
        Dim sys As TubingSystem = venti.OwnerCollection.TubingSystem
        Dim result As SdoTextShape = Nothing
        Dim systemText As New Generic.List(Of String)

        If venti IsNot Nothing Then
            ' Unlike indoor units, which pass 210.0, the width passed here is
            ' ConstructionParam.XOffset, so it follows the configured diagram type.
            systemText.AddRange(CreateTextLength(If(venti.DrawingNumber.Length > 0, venti.DrawingNumber, " "), ConstructionParam.XOffset))
            systemText.AddRange(CreateTextLength(If(venti.Master Is Nothing, "", venti.Master.ModelName), ConstructionParam.XOffset))
            systemText.AddRange(CreateText(venti.RoomName, 10))

            Dim index As Integer = 0
            Dim ptAnchor As New SdoPoint
            For Each s As String In systemText
                result = CType(Me.AddText(page, s, CadDataExportPage.IndoorUnitTextLayerName, New SdoPoint(0.0, 0.0)), SdoTextShape)
                Dim ptText As New SdoPoint()
                If ptAnchor.IsZero Then
                    ptText = New SdoPoint(pt.X, pt.Y - shapeHeight)
                Else
                    ptText = New SdoPoint(ptAnchor.X, ptAnchor.Y - result.Height)
                End If
                result.Pin = ptText
                result.Refresh()
                ptAnchor = New SdoPoint(ptText.X, ptText.Y)

                index += 1
            Next
        End If
        Return result
    End Function
#End Region

#Region "ERV text"
    Private Function CreateERVKitText(ByVal page As SdoPage, _
       ByVal erv As ERVKit, _
       ByVal pt As SdoPoint, _
       ByVal shapeHeight As Double) As SdoTextShape
        ' Follows the same layout as the ventilator label: drawing number or a space, the model
        ' name with XOffset as the width, and the room name, stacked downward from one shape
        ' height below pt.
        Dim sys As TubingSystem = erv.OwnerCollection.TubingSystem
        Dim result As SdoTextShape = Nothing
        Dim systemText As New Generic.List(Of String)

        If erv IsNot Nothing Then
            systemText.AddRange(CreateTextLength(If(erv.DrawingNumber.Length > 0, erv.DrawingNumber, " "), ConstructionParam.XOffset))
            systemText.AddRange(CreateTextLength(If(erv.Master Is Nothing, "", erv.Master.ModelName), ConstructionParam.XOffset))
            systemText.AddRange(CreateText(erv.RoomName, 10))

            Dim index As Integer = 0
            Dim ptAnchor As New SdoPoint
            For Each s As String In systemText
                result = CType(Me.AddText(page, s, CadDataExportPage.IndoorUnitTextLayerName, New SdoPoint(0.0, 0.0)), SdoTextShape)
                Dim ptText As New SdoPoint()
                If ptAnchor.IsZero Then
                    ptText = New SdoPoint(pt.X, pt.Y - shapeHeight)
                Else
                    ptText = New SdoPoint(ptAnchor.X, ptAnchor.Y - result.Height)
                End If
                result.Pin = ptText
                result.Refresh()
                ptAnchor = New SdoPoint(ptText.X, ptText.Y)

                index += 1
            Next
        End If
        Return result
    End Function
#End Region

End Class
