' Rebuilds the upstream/downstream links (InItems and OutItems) between outdoor units, tubes,
' branches and indoor units by matching tube vertices against unit pins and shape function points
' on the drawing page. RefreshConnections_OLD clears every link, ties indoor units and outdoor
' units to the tubes that touch them, and records each outdoor tube's far end. With one outdoor
' unit it walks downstream from that far end. With several, it joins their tubes at a branch,
' picks a main tube past that branch, and walks from there. Layer visibility is forced on for the
' search and restored in Finally, and TubingError stays True until the rebuild finishes.
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing

Partial Public Class TubingSystemConnection

#Region "配管接続"

    ''' <summary>
    ''' Callers get nothing back; the result is the rewritten InItems/OutItems of every item, plus
    ''' IsMainTube, MainTube, IsPrimary and IsConnectOutdoorUnit flags.
    ''' </summary>
    Public Sub RefreshConnections_OLD()
        ' Leaves every link untouched while edit events are cancelled, so nothing is cleared or
        ' rebuilt.
        If _tubingSystem.AfterEditEventCancel Then Return

        ' Maps each outdoor tube's far-end vertex, the end away from the unit pin, to that tube;
        ' the walk downstream starts from these vertices.
        Dim tubes As New Dictionary(Of SdoPoint, Tube)
        Me.IsTeesError = False
        ' The flag reset above still happens, but with no outdoor units nothing is cleared, no
        ' layers change and TubingError is not touched.
        If _tubingSystem.OutdoorUnits.Count = 0 Then
            Return
        End If


        ' 配管接続には直接、線分レイヤーは関与しないので、壁非表示中でも更新する
        ' 室外ユニットへの接続が検索できない場合がある為）
        ' "冷媒管接続処理"中で"冷媒管延長処理"を行うと配管の接続関係が正しく処理できない場合がある為
        Dim bLayer_RefrigerantTubing As Boolean = _tubingSystem.SdoPage.Layers.Item(GlobalModule.ReservedLayerKeys.RefrigerantTubing).Visible
        ' Each of the four layers keeps its saved value so the Finally block can restore it
        ' whichever way the method exits.
        _tubingSystem.SdoPage.Layers.Item(GlobalModule.ReservedLayerKeys.RefrigerantTubing).Visible = True

        Dim bLayer_AutoConnectionsRefrigerant As Boolean = _tubingSystem.SdoPage.Layers.Item(GlobalModule.ReservedLayerKeys.AutoConnectionsRefrigerant).Visible
        _tubingSystem.SdoPage.Layers.Item(GlobalModule.ReservedLayerKeys.AutoConnectionsRefrigerant).Visible = True

        Dim bLayer_IndoorUnit As Boolean = _tubingSystem.SdoPage.Layers.Item(GlobalModule.ReservedLayerKeys.Unit).Visible
        _tubingSystem.SdoPage.Layers.Item(GlobalModule.ReservedLayerKeys.Unit).Visible = True

        Dim bLayer_OutdoorUnit As Boolean = _tubingSystem.SdoPage.Layers.Item(GlobalModule.ReservedLayerKeys.OutdoorUnit).Visible
        _tubingSystem.SdoPage.Layers.Item(GlobalModule.ReservedLayerKeys.OutdoorUnit).Visible = True

        ' Function points must be current before the loops below compare them with tube vertices.
        _tubingSystem.Drawing.RefreshUnitFunctionPoints(GlobalModule.InputModeTypes.冷媒配管)

        Try
            ' ----------------------------------------------------------------------------
            ' 配管の接続関係を一旦クリアし再構築する
            ' ----------------------------------------------------------------------------
            _tubingSystem.ConnectItemsClear()

            ' ----------------------------------------------------------------------------
            ' 配管方式の設定がない場合は以降の処理は行わない
            ' ----------------------------------------------------------------------------
            If _tubingSystem.SystemDivision Is Nothing Then
                ' This Return runs after ConnectItemsClear, so a system with no division ends with
                ' all links removed; Finally still restores the layers.
                Return
            End If

            ' ----------------------------------------------------------------------------
            ' TubingError にTrueに設定して各処理を行う
            '   At Tubing.GetUpstreamsBranches @ 468
            ' ----------------------------------------------------------------------------
            _tubingSystem.TubingError = True

            ' ----------------------------------------------------------------------------
            ' 室内ユニットに配管を接続
            ' ----------------------------------------------------------------------------
            For Each indoorUnit As IndoorUnit In Me._tubingSystem.IndoorUnits.GetIndoorUnits()
                ' Indoor units without a shape are skipped and keep the empty links left by the
                ' clear.
                If indoorUnit.Shape IsNot Nothing Then
                    Dim cnt As Integer = 0

                    ' InItems is cleared on every match, so a unit with several touching function
                    ' points ends up linked only to the tube found for the last one.
                    For Each fp As SdoFunctionPoint In indoorUnit.Shape.FunctionPoints
                        For Each tube As Tube In Me._tubingSystem.Tubes
                            ' The first tube in Tubes order whose vertices include the function
                            ' point wins, because the loop exits on the first match.
                            If tube.Shape.Vertexes.Contains(fp.Location, True) = True Then
                                ' 室内ユニットに接続された配管がある場合は、
                                ' 一旦接続関係を全てクリアしてから追加
                                indoorUnit.InItems.Clear()
                                indoorUnit.InItems.Add(tube)

                                ' The tube's downstream side becomes just this indoor unit,
                                ' replacing any earlier link.
                                tube.OutItems.Clear()
                                tube.OutItems.Add(indoorUnit)

                                Exit For
                            End If
                        Next tube

                        cnt = cnt + 1
                    Next fp
                End If
            Next indoorUnit

            Dim bSecondaryExist As Boolean = False

            ' ----------------------------------------------------------------------------
            ' 室外ユニットに配管を接続
            ' ----------------------------------------------------------------------------
            For Each outdoorUnit As OutdoorUnit In Me._tubingSystem.OutdoorUnits
                ' Holds the first tube whose vertices include the unit's pin; it stays Nothing
                ' when no tube touches the unit.
                Dim extensionFunctionPointTube As Tube = Nothing
                For Each tube As Tube In Me._tubingSystem.Tubes
                    If outdoorUnit.Shape IsNot Nothing Then
                        If tube.Shape.Vertexes.Contains(outdoorUnit.Shape.Pin, True) = True Then
                            extensionFunctionPointTube = tube
                            Exit For
                        End If
                    End If
                Next tube

                If extensionFunctionPointTube IsNot Nothing Then
                    ' Contains checks keep a unit and tube from being linked twice.
                    If outdoorUnit.OutItems.Contains(extensionFunctionPointTube) = False Then
                        outdoorUnit.OutItems.Add(extensionFunctionPointTube)
                    End If

                    If extensionFunctionPointTube.InItems.Contains(outdoorUnit) = False Then
                        extensionFunctionPointTube.InItems.Add(outdoorUnit)
                    End If

                    ' 室外ユニットに配管が接続されているフラグをON
                    extensionFunctionPointTube.IsConnectOutdoorUnit = True

                    ' 室外ユニットが1台しかない場合は、接続された配管は本管として設定する
                    If Me._tubingSystem.OutdoorUnits.Count = 1 Then
                        ' With one outdoor unit its tube is the main tube outright; with several,
                        ' the main tube is chosen later from the joining branch.
                        extensionFunctionPointTube.IsMainTube = True
                        _tubingSystem.MainTube = extensionFunctionPointTube
                    End If

                    ' The far end is whichever endpoint is not the pin: a tube with vertices
                    ' (0,0),(5,0),(5,8) and pin (0,0) gives (5,8); any other pin position gives
                    ' vertex 0.
                    With extensionFunctionPointTube.Shape.Vertexes
                        Dim extensionTubeVertex As SdoPoint = Nothing

                        ' 線分の始点に一致する室外ユニットが存在する
                        If .Item(0).Identical(outdoorUnit.Shape.Pin) Then
                            extensionTubeVertex = .Item(extensionFunctionPointTube.Shape.Vertexes.Count - 1)

                            ' 線分の終点に一致する室外ユニットが存在する
                        Else
                            extensionTubeVertex = .Item(0)

                        End If

                        ' Two outdoor tubes that share a far-end vertex produce one entry, which
                        ' makes the count check in the multi-unit case fail.
                        If tubes.ContainsKey(extensionTubeVertex) = False Then
                            tubes.Add(extensionTubeVertex, extensionFunctionPointTube)
                        End If
                    End With

                End If

                ' メイン電源が同じでも配管方式・冷媒回路数が異なる室外ユニットが存在する場合
                If outdoorUnit.IsPrimary Then
                    ' Set when any outdoor unit is already marked primary, which stops the primary
                    ' selection below.
                    bSecondaryExist = True
                End If
            Next outdoorUnit

            ' ----------------------------------------------------------------------------
            ' アウトドアユニットの副電源を本管として設定する場合
            ' ----------------------------------------------------------------------------
            If _tubingSystem.SetOutdoorUnit IsNot Nothing Then

                ' A primary is chosen only when none exists yet and SetOutdoorUnits covers exactly
                ' as many units as the system has.
                If bSecondaryExist = False _
                        AndAlso _tubingSystem.SetOutdoorUnit.SetOutdoorUnits.Count = _tubingSystem.OutdoorUnits.Count Then
                    Dim primaryOutdoorUnit As OutdoorUnit = Nothing
                    For Each outdoorUnit As OutdoorUnit In _tubingSystem.OutdoorUnits
                        If primaryOutdoorUnit Is Nothing Then
                            primaryOutdoorUnit = outdoorUnit
                        ElseIf outdoorUnit.Shape.Pin.X < primaryOutdoorUnit.Shape.Pin.X Then
                            primaryOutdoorUnit = outdoorUnit
                        End If
                    Next outdoorUnit

                    If primaryOutdoorUnit IsNot Nothing Then
                        primaryOutdoorUnit.IsPrimary = True
                    End If

                End If

            End If

            ' ----------------------------------------------------------------
            ' アウトドアユニットが1台の場合
            ' ----------------------------------------------------------------
            If _tubingSystem.OutdoorUnits.Count = 1 AndAlso tubes.Count = 1 Then
                ' Needs exactly one recorded far end; the walk starts from that vertex with no
                ' upstream item.
                For Each tube As KeyValuePair(Of SdoPoint, Tube) In tubes
                    TubeUnderConnect(tube.Value, tube.Key, Nothing)
                Next tube
            End If

            ' ----------------------------------------------------------------
            ' アウトドアユニットが複数台の場合
            ' ----------------------------------------------------------------
            If _tubingSystem.OutdoorUnits.Count > 1 Then
                ' Each outdoor unit must have given a distinct far end. Returning here skips the
                ' reset at the end, so TubingError stays True.
                If tubes.Count <> _tubingSystem.OutdoorUnits.Count Then
                    Return
                End If

                Dim bError As Boolean = False

                ' Branches reached by outdoor tubes, each listed once even when several tubes meet
                ' it.
                Dim joinBranches As New List(Of Branch)
                ' Branch function points already used by outdoor tubes, keyed by location; the
                ' pass below skips these to find the branch's remaining outlets.
                Dim joinFunctionPoints As New Dictionary(Of SdoPoint, SdoFunctionPoint)

                If _tubingSystem.Branches.Count > 0 Then
                    For Each vertex As SdoPoint In tubes.Keys
                        Dim joinBranch As Branch = Nothing
                        ' The joining branch is the one with a function point on this far end.
                        For Each branch As Branch In _tubingSystem.Branches
                            ' The joinBranch Is Nothing guard keeps the first branch in Branches
                            ' order whose function point sits on the vertex.
                            If joinBranch Is Nothing AndAlso branch.Shape IsNot Nothing Then
                                For Each fp As SdoFunctionPoint In branch.Shape.FunctionPoints
                                    If fp.Location.Identical(vertex) Then joinBranch = branch
                                Next fp
                            End If
                        Next branch

                        If joinBranch IsNot Nothing Then
                            ' Links the outdoor tube to the branch in both directions without a
                            ' duplicate check; the clear at the start leaves these lists empty.
                            joinBranch.InItems.Add(tubes(vertex))
                            tubes(vertex).OutItems.Add(joinBranch)

                            If joinBranches.Contains(joinBranch) = False Then
                                joinBranches.Add(joinBranch)
                            End If

                            For Each fp As SdoFunctionPoint In joinBranch.Shape.FunctionPoints
                                If fp.Location.Identical(vertex) Then
                                    ' Add throws if the same location is already a key, so each
                                    ' join point must be unique on the page.
                                    joinFunctionPoints.Add(fp.Location, fp)
                                End If
                            Next fp

                            ' Continue skips the error flag below, so bError is set only for a far
                            ' end that reaches no branch.
                            Continue For
                        End If

                        bError = True
                    Next vertex

                    ' One unmatched far end aborts the whole multi-unit join, leaving
                    ' outdoor-to-branch links made so far in place.
                    If bError Then
                        Return
                    End If
                End If

                Dim mainTube As Tube = Nothing
                Dim mainTubeVertex As SdoPoint = Nothing

                ' Repeats the scan once per joining branch. A branch that gains an out-item fails
                ' the OutItems.Count = 0 test on later passes, so each such branch is handled
                ' once.
                For i As Integer = 0 To joinBranches.Count - 1
                    For Each branch As Branch In joinBranches
                        ' Exactly two incoming tubes and nothing downstream marks a branch where
                        ' two outdoor tubes merge.
                        If branch.InItems.Count = 2 AndAlso branch.OutItems.Count = 0 Then
                            branch.IsConnectOutdoorUnit = True

                            For Each fp As SdoFunctionPoint In branch.Shape.FunctionPoints
                                ' Only function points not used by an outdoor tube are outlets;
                                ' each is followed through the first tube touching it.
                                If joinFunctionPoints.ContainsKey(fp.Location) = False Then
                                    Dim lineShape As SdoShape = Nothing
                                    For Each tube As Tube In _tubingSystem.Tubes
                                        If tube.Shape.Vertexes.Contains(fp.Location, True) Then
                                            lineShape = tube.Shape
                                            Exit For
                                        End If
                                    Next tube

                                    ' Requires the touching shape's Tag to be a Tube; otherwise
                                    ' this outlet is skipped and gets no link.
                                    If lineShape IsNot Nothing AndAlso lineShape.Tag IsNot Nothing AndAlso TypeOf lineShape.Tag Is Tube Then
                                        branch.OutItems.Add(lineShape.Tag)
                                        Call DirectCast(lineShape.Tag, Tube).InItems.Add(branch)

                                        Dim endPoint As SdoPoint = Nothing
                                        ' Same far-end rule as for outdoor tubes: if vertex 0 is
                                        ' the outlet, the last vertex is the far end.
                                        If lineShape.Vertexes.Item(0).Identical(fp.Location) Then
                                            endPoint = lineShape.Vertexes.Item(lineShape.Vertexes.Count - 1)
                                        Else
                                            endPoint = lineShape.Vertexes.Item(0)
                                        End If

                                        Dim partShape As SdoShape = Nothing
                                        For Each shape As SdoShape In _tubingSystem.SdoPage.Shapes
                                            ' Scans only image shapes on the Unit layer, stopping
                                            ' at the first function point on the far end, though
                                            ' the outer shape loop keeps going.
                                            If shape.LayerKey = GlobalModule.ReservedLayerKeys.Unit AndAlso shape.ShapeType = SdoShapeTypes.イメージ Then
                                                For Each shapeFp As SdoFunctionPoint In shape.FunctionPoints
                                                    If shapeFp.Location.Identical(endPoint) Then
                                                        partShape = shape
                                                        Exit For
                                                    End If
                                                Next shapeFp
                                            End If
                                        Next shape

                                        If partShape IsNot Nothing AndAlso partShape.Tag IsNot Nothing Then
                                            ' A header joint or reducer at the far end makes this
                                            ' outlet tube the main tube; a Branch tag or any other
                                            ' tag does not.
                                            If Not TypeOf partShape.Tag Is Branch AndAlso (TypeOf partShape.Tag Is HeaderJoint OrElse TypeOf partShape.Tag Is Reducer) Then
                                                mainTube = DirectCast(lineShape.Tag, Tube)
                                                mainTubeVertex = endPoint
                                            End If
                                        Else
                                            ' When no tagged part sits at the far end, an indoor
                                            ' unit function point there also makes this the main
                                            ' tube.
                                            For Each indoorUnit As IndoorUnit In _tubingSystem.IndoorUnits.GetIndoorUnits()
                                                If indoorUnit.Shape IsNot Nothing Then
                                                    For Each unitFp As SdoFunctionPoint In indoorUnit.Shape.FunctionPoints
                                                        If unitFp.Location.Identical(endPoint) Then
                                                            mainTube = DirectCast(lineShape.Tag, Tube)
                                                            mainTubeVertex = endPoint
                                                            Exit For
                                                        End If
                                                    Next unitFp
                                                End If
                                            Next indoorUnit
                                        End If
                                    End If
                                End If
                            Next fp
                        End If
                    Next branch
                Next i

                ' Each match overwrites mainTube, so the last qualifying outlet found across all
                ' passes is used; with none, no main tube is set and no walk happens.
                If mainTube IsNot Nothing Then
                    mainTube.IsMainTube = True
                    _tubingSystem.MainTube = mainTube
                    ' Walks downstream from the main tube's far end, like the single-unit case.
                    TubeUnderConnect(mainTube, mainTubeVertex, Nothing)
                End If
            End If

            ' ----------------------------------------------------------------------------
            ' 3管式の場合は室外ユニットに接続されているOutItems(＝分岐)の配管タイプを変更する
            ' ----------------------------------------------------------------------------
            If _tubingSystem.SystemDivision.Is3way Then
                ' Only the first downstream item of each outdoor unit is refreshed; units with no
                ' out-items are skipped.
                For Each outdoorUnit As OutdoorUnit In _tubingSystem.OutdoorUnits
                    If outdoorUnit.OutItems.Count > 0 Then
                        Me.RefreshTubeType(outdoorUnit.OutItems(0))
                    End If
                Next outdoorUnit
            End If

        Finally
            ' ----------------------------------------------------------------------------
            ' レイヤー表示を元に戻す
            ' ----------------------------------------------------------------------------
            _tubingSystem.SdoPage.Layers.Item(GlobalModule.ReservedLayerKeys.RefrigerantTubing).Visible =
                bLayer_RefrigerantTubing
            ' Restores the saved visibility of each forced layer, including after an early Return
            ' or an exception.
            _tubingSystem.SdoPage.Layers.Item(
                GlobalModule.ReservedLayerKeys.AutoConnectionsRefrigerant).Visible = bLayer_AutoConnectionsRefrigerant
            _tubingSystem.SdoPage.Layers.Item(GlobalModule.ReservedLayerKeys.Unit).Visible = bLayer_IndoorUnit
            _tubingSystem.SdoPage.Layers.Item(GlobalModule.ReservedLayerKeys.OutdoorUnit).Visible =
                bLayer_OutdoorUnit
        End Try

        ' Reached only when the Try block completes without a Return or exception; any early exit
        ' inside it leaves TubingError True.
        _tubingSystem.TubingError = False
    End Sub

    ''' <summary>
    ''' Links each outdoor unit directly to an indoor unit through a single tube with no branch,
    ''' using page searches from the unit's pin instead of walking the tube lists.
    ''' </summary>
    Private Sub Connect_GHP_Dual_InSingleIndoorUnit()
        For Each outdoorUnit As OutdoorUnit In Me._tubingSystem.OutdoorUnits
            ' Looks for a shape on the refrigerant tubing layer at the outdoor unit's pin; outdoor
            ' units with no such Tube shape are skipped.
            Dim lineShape As SdoShape = _tubingSystem.SearchSdoShapeEx(_tubingSystem.SdoPage, outdoorUnit.Shape.Pin,
                GlobalModule.ReservedLayerKeys.RefrigerantTubing, 0, Nothing, 1.0)

            If lineShape IsNot Nothing AndAlso TypeOf lineShape.Tag Is Tube Then
                Dim tube As Tube = DirectCast(lineShape.Tag, Tube)
                outdoorUnit.OutItems.Add(tube)
                tube.InItems.Add(outdoorUnit)

                tube.IsConnectOutdoorUnit = True

                ' Takes the tube end away from the pin as the point to search for the indoor unit.
                Dim connectStartpint As SdoPoint
                Dim indoorUnitShape As SdoShape
                If lineShape.Vertexes.Item(0).Identical(outdoorUnit.Shape.Pin) Then
                    connectStartpint = lineShape.Vertexes.Item(lineShape.Vertexes.Count - 1)
                Else
                    connectStartpint = lineShape.Vertexes.Item(0)
                End If

                ' Searches only image shapes on the Unit layer at that far end; a match whose Tag
                ' is not an IndoorUnit adds no downstream link.
                indoorUnitShape = _tubingSystem.SearchSdoShapeEx(_tubingSystem.SdoPage,
                    connectStartpint, GlobalModule.ReservedLayerKeys.Unit, SdoShapeTypes.イメージ, Nothing, 1.0)

                If indoorUnitShape IsNot Nothing AndAlso TypeOf indoorUnitShape.Tag Is IndoorUnit Then
                    Dim indoorUnit As IndoorUnit = DirectCast(indoorUnitShape.Tag, IndoorUnit)
                    ' Only the indoor side checks for duplicates; the tube's OutItems below and
                    ' the outdoor links above are added without any check.
                    If indoorUnit.InItems.Contains(tube) = False Then
                        indoorUnit.InItems.Add(tube)
                    End If

                    tube.OutItems.Add(indoorUnit)
                End If
            End If
        Next outdoorUnit

    End Sub

#End Region


End Class
