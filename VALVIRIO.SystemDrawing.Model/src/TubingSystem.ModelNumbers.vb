' Keeps a tubing system's connection links and part masters in step with its drawing page.
' ConnectItemsClear empties every part's InItems/OutItems links and resets tube state.
' CorrectTubeConnectedState relinks tubes downstream of a branch by matching tube end points.
' RefreshModelNumbers then assigns Master values and images from capacities read through those
' links, with CheckFirst walking the links upstream to tell whether a branch is first after the
' outdoor side. ClearTubingObjectsProc removes the generated parts, their page shapes and their
' comments from the page and from the system's collections.
Imports VALVIRIO.SystemDrawing
Imports Belnedex.DrawingObjects
Imports VALVIRIO.Forms
Imports TD.SandardManager

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)



    ''' <summary>
    ''' Resets the connection state of the parts in the system. The main tube is forgotten and the
    ''' parts' link lists are emptied. Each plan tube goes back to a non-main two-way tube with the
    ''' two-way refrigerant colour, and branches lose their outdoor-unit flag. Each tube shape is
    ''' tagged with its tube again, so a shape found on the page leads back to its tube.
    ''' </summary>
    Public Sub ConnectItemsClear()

        Me._mainTube = Nothing
        For Each ou_id As IndoorUnit In Me._indoorUnits
            ou_id.InItems.Clear()
            ou_id.OutItems.Clear()
        Next

        For Each tb As Tube In Me._tubes
            tb.IsMainTube = False
            tb.InItems.Clear()
            tb.OutItems.Clear()
            CType(tb.Shape, SdoShape).LineColor = SpgDrawingConfig.RefrigerantTube_2way
            tb.Type = TubeTypes._2Way


            If Not (tb.Shape Is Nothing) Then
                CType(tb.Shape, SdoShape).Tag = tb
            End If


        Next
        ' Vertical tubes keep their link lists here; only their type is reset.
        For Each tb As Tube In Me._verticalTubes
            tb.Type = TubeTypes._2Way

        Next

        For Each bt As Branch In Me._branches
            bt.InItems.Clear()
            bt.OutItems.Clear()
            bt.IsConnectOutdoorUnit = False
        Next

        For Each hj As HeaderJoint In Me._headerJoints
            hj.InItems.Clear()
            hj.OutItems.Clear()
        Next

        For Each fs As FlowSelector In Me._flowSelectors
            fs.InItems.Clear()
            fs.OutItems.Clear()
        Next

        ' End caps have only their input list cleared.
        For Each eo As EndCap In Me._endCaps

            eo.InItems.Clear()

        Next

        For Each rs As Riser In Me._risers
            rs.InItems.Clear()
            rs.OutItems.Clear()
        Next

        For Each sv As ShutoffValve In Me._shutoffValves
            sv.InItems.Clear()
            sv.OutItems.Clear()
        Next

    End Sub

    ''' <summary>
    ''' 分岐から対象の配管までの経路を再帰的に検索する（対象配管が本線以降の配管になっている場合）
    ''' </summary>
    Private Function CorrectTubeConnectedState(ByVal tb As Tube, ByVal pt As SdoPoint) As Boolean
        ' Works only on a tube that has no outputs yet. It looks for a branch shape at pt, meaning
        ' an arc, ellipse or polyline on the branch layer within 1.0. It then adds every other
        ' plan tube with an end exactly at pt as a branch output and recurses from each such
        ' tube's far end. The recursion stops at a tube that already has outputs or whose far end
        ' has no branch shape.
        Dim res As Boolean = False
        If tb.OutItems.Count = 0 Then


            Dim bt As Branch = Nothing
            Dim jmShape As SdoShape = SearchSdoShapeEx(Me._sdoPage, pt, ReservedLayerKeys.Branch, SdoShapeTypes.円弧 + SdoShapeTypes.楕円 + SdoShapeTypes.ポリライン, Nothing, 1.0R)
            If Not (jmShape Is Nothing) Then
                If TypeOf jmShape.Tag Is Branch Then
                    bt = CType(jmShape.Tag, Branch)
                End If
            End If

            If Not (bt Is Nothing) Then


                ' The tube becomes the branch's input only when the branch has none yet, so a
                ' branch already fed from elsewhere keeps its first input.
                If bt.InItems.Count = 0 Then
                    bt.InItems.Add(tb)
                    If Not tb.OutItems.Contains(bt) Then
                        tb.OutItems.Add(bt)
                    End If
                End If

                For Each tb2 As Tube In Me._tubes
                    If tb2 IsNot tb Then


                        ' idx picks the vertex at the opposite end of tb2 from pt. If the first of
                        ' four vertexes matches pt, idx is 3; if the last one matches, idx is 0.
                        ' -1 means tb2 does not touch pt.
                        Dim idx As Integer = -1
                        If CType(tb2.Shape, SdoShape).Vertexes.Item(0).Identical(pt) Then
                            idx = CType(tb2.Shape, SdoShape).Vertexes.Count - 1
                        ElseIf CType(tb2.Shape, SdoShape).Vertexes.Item(CType(tb2.Shape, SdoShape).Vertexes.Count - 1).Identical(pt) Then
                            idx = 0
                        End If

                        If idx <> -1 Then
                            ' tb2 takes the branch as input only if it has no input yet. The
                            ' recursive call below runs even when tb2 was already an output of
                            ' this branch.
                            If Not bt.OutItems.Contains(tb2) Then
                                bt.OutItems.Add(tb2)
                                If tb2.InItems.Count = 0 Then
                                    tb2.InItems.Add(bt)
                                End If

                            End If
                            Me.CorrectTubeConnectedState(tb2, CType(tb2.Shape, SdoShape).Vertexes.Item(idx))
                        End If
                    End If
                Next

            End If
        End If

        Return res
    End Function

    ''' <summary>
    ''' Assigns masters and images using the current links, read through GetInTube, CheckFirst and
    ''' the connection queries. LC or RAC systems only get branch tee images set from their
    ''' direction. Other systems size the main tube first and then skip it in the tube loops. After
    ''' that come vertical tubes, flow selectors, header joints, outdoor-connect branches, the
    ''' remaining branches, PMV kits and shutoff valves, in that order.
    ''' </summary>
    Public Sub RefreshModelNumbers()
        ' A branch whose direction is none of the four tee keys keeps its image but is still
        ' refreshed.
        If IsLC OrElse IsRAC Then
            For Each bt As Branch In Me._branches
                Select Case bt.Direction
                    Case ManualBranchDirectionKeys.Tees_Top
                        bt.Shape.Image = Me.Document.ImageManager.GetImage("brancht_top")
                    Case ManualBranchDirectionKeys.Tees_Bottom
                        bt.Shape.Image = Me.Document.ImageManager.GetImage("brancht_bottom")
                    Case ManualBranchDirectionKeys.Tees_Left
                        bt.Shape.Image = Me.Document.ImageManager.GetImage("brancht_left")
                    Case ManualBranchDirectionKeys.Tees_Right
                        bt.Shape.Image = Me.Document.ImageManager.GetImage("brancht_right")
                End Select

                CType(bt.Shape, SdoShape).Refresh()
            Next
        Else
            '分岐、マニホールドの確定
            If Not (Me._mainTube Is Nothing) Then
                Me.SetTubeSize(Me._mainTube, False)
            End If

            For Each tb As Tube In Me._tubes
                If Not tb.Equals(Me._mainTube) Then
                    Me.SetTubeSize(tb, False)
                End If
            Next

            For Each tb As Tube In Me._verticalTubes
                If Not tb.Equals(Me._mainTube) Then
                    Me.SetVerticalTubeSize(tb)
                End If
            Next

            For Each fs As FlowSelector In Me._flowSelectors
                Me.SetFlowSelectorSize(fs)
            Next

            For Each _mj As HeaderJoint In Me._headerJoints
                ' Error state and capacity are reset before each header joint is sized, so values
                ' from an earlier pass do not carry over unless sizing sets them again.
                _mj.ErrorState = HeaderJoint.ErrorStates.none
                _mj.ErrorCapacity = 0
                _mj.Master = Me.SetHeaderSize(_mj)
            Next

            For Each bt As Branch In Me._ouConnectBranches
                ' Outdoor-connect branches are sized from the cooling capacity of the outdoor
                ' units above them, in horsepower and in kW, with True as the last argument,
                ' unlike the indoor-side loop below.
                Dim ch As Double = Me._connection.GetTopConnectedOutdoorUnitsCapacity(bt, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
                Dim ck As Double = Me._connection.GetTopConnectedOutdoorUnitsCapacity(bt, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)
                bt.Master = Me.SetBranchSize(bt, ch, ck, True)
            Next


            For Each bt As Branch In Me._branches
                ' Other branches use the cooling capacity of the indoor units below them, in
                ' horsepower and in maximum kW.
                Dim ch As Double = Me._connection.GetBottomConnectedIndoorUnitsCapacity(bt, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
                Dim ck As Double = Me._connection.GetBottomConnectedIndoorUnitsCapacity(bt, CapacityKinds.ByMaxkW, CoolHeatKeys.冷房, Nothing)
                If Me.FirstBranchSelectWithOUPaca Then

                    Dim ouMaster As FixedOutdoorUnit = Me.GetSystemOuMaster
                    If Not (ouMaster Is Nothing) AndAlso ouMaster.CapacityCode <> 0 AndAlso ouMaster.CoolCapacity <> 0 Then


                        ' first becomes True in two cases. One is when the branch's input tube is
                        ' the main tube. The other is when CheckFirst, walking upstream from that
                        ' tube's input, reaches the main tube or an outdoor unit. A branch without
                        ' an input tube is instead checked from the input of the riser found by
                        ' its key.
                        Dim first As Boolean = False


                        Dim tube As Tube = bt.GetInTube
                        If tube Is Nothing Then
                            Dim rs As Riser = Me._risers.SearchRiserFromBranch(bt.Key)
                            If Not rs Is Nothing AndAlso rs.InItems.Count > 0 Then
                                first = Me.CheckFirst(rs.InItems(0))
                            End If
                        Else
                            If tube.IsMainTube Then
                                first = True
                            Else
                                If tube.InItems.Count > 0 Then
                                    first = Me.CheckFirst(tube.InItems(0))
                                End If
                            End If
                        End If
                        ' Both values are replaced together. Take indoor totals ch 12 and ck 30
                        ' against a master with code 10 and cool capacity 28: the branch is sized
                        ' with 10 and 28. A first branch gets the master's values whatever its
                        ' totals. A master with zero code or zero cool capacity skips this cap.
                        If first OrElse ch > ouMaster.CapacityCode OrElse ck > ouMaster.CoolCapacity Then
                            ch = ouMaster.CapacityCode
                            ck = ouMaster.CoolCapacity
                        End If

                    End If
                End If
                bt.Master = Me.SetBranchSize(bt, ch, ck, False)
                Me.SetBanchImage(bt)
            Next

            For Each pm As PmvKit In Me._pmvKits
                Me.SetPMVSize(pm)
            Next

            For Each sv As ShutoffValve In Me._shutoffValves
                Me.SetShutoffValveMaster(sv)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Follows only the first input of each part upstream. It answers True on reaching an outdoor
    ''' unit or the main tube. It passes through a riser that is not a branch, and through a flow
    ''' selector whose master is set and not multi. It answers False anywhere else, including a part
    ''' with no input, a branch riser or a multi flow selector. For example, tube → non-branch riser
    ''' → outdoor unit gives True, while tube → branch gives False.
    ''' </summary>
    Private Function CheckFirst(ByVal item As Object) As Boolean
        Dim res As Boolean = False
        Dim ty As ObjectTypeKeys = GetObjectType(item)
        Select Case ty
            Case ObjectTypeKeys.室外機
                res = True
            Case ObjectTypeKeys.立ち管
                Dim rd As Riser = CType(item, Riser)
                If Not rd.IsBranch AndAlso rd.InItems.Count > 0 Then
                    res = Me.CheckFirst(rd.InItems(0))
                End If
            Case ObjectTypeKeys.電磁弁
                Dim fs As FlowSelector = CType(item, FlowSelector)
                If fs.InItems.Count > 0 AndAlso (fs.Master IsNot Nothing) AndAlso Not fs.Master.IsMulti Then
                    res = Me.CheckFirst(fs.InItems(0))
                End If
            Case ObjectTypeKeys.配管
                Dim tb As Tube = CType(item, Tube)
                If tb.IsMainTube Then
                    res = True
                Else
                    If tb.InItems.Count > 0 Then
                        res = Me.CheckFirst(tb.InItems(0))
                    End If
                End If
        End Select

        Return res

    End Function

    ''' <summary>
    ''' IMS_Base口径の設定
    ''' </summary>
    Private Sub SetTubeSizeIMS(ByVal tb As Tube)

        ' Only a tube with exactly one input and one output can get IMS sizes. Any other tube has
        ' its base pipe sizes zeroed, its position set back to OU and no expander or reducer.
        If tb.InItems.Count <> 1 OrElse tb.OutItems.Count <> 1 Then
            tb.BasePipes.Gaz = 0
            tb.BasePipes.Liquid = 0
            tb.IMS_Positon = UnitIndex.OU
            tb.IMS_AddExpander = False
            tb.IMS_AddReducer = False
            Return
        End If

        Dim ou As OutdoorUnit = TryCast(tb.InItems(0), OutdoorUnit)
        Dim iu As IndoorUnit = TryCast(tb.OutItems(0), IndoorUnit)

        ' When the ends are an outdoor and an indoor unit that both have masters, a Piping_IMS row
        ' supplies the sizes. The first row in enumeration order wins if it matches the outdoor
        ' master's piping table key and the tube's current IMS position, and its capacity rank is
        ' above the indoor unit's. With indoor rank 5 and matching rows of rank 4, 6 and 8 in that
        ' order, 4 is skipped and 6 is used. If no row matches, or the ends are other parts, the
        ' tube keeps its earlier values.
        If ou IsNot Nothing AndAlso ou.Master IsNot Nothing _
            AndAlso iu IsNot Nothing AndAlso iu.Master(False) IsNot Nothing Then

            Dim _pKey As Integer = ou.Master.PipingTableKey
            Dim capa As Integer = iu.Master(False).CapacityRank
            Dim _pos As UnitIndex = tb.IMS_Positon
            For Each _pipIMS As FixedPiping_IMS In FixedDatas.Piping_IMS.Values
                If _pipIMS.PipingTableKey = _pKey _
                    AndAlso _pipIMS.PositionEnum = _pos _
                        AndAlso capa < _pipIMS.CapacityRank Then

                    tb.BasePipes.Gaz = _pipIMS.GasPipesize
                    tb.BasePipes.Liquid = _pipIMS.Liquidsize
                    tb.IMS_AddExpander = _pipIMS.AddExpander
                    tb.IMS_AddReducer = _pipIMS.AddReducer

                    Return
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' システム内オブジェクトの削除・初期化
    ''' </summary>
    Public Sub ClearTubingObjectsProc(Optional ByVal clearButtonPressed As Boolean = False)
        ' Branches, tubes, PMV kits, ball valves, end caps, shutoff valves and page breaks always
        ' lose their shapes and collection entries. With clearButtonPressed, only non-multi flow
        ' selectors that have a master are removed, and header joints are kept. Otherwise all flow
        ' selectors and header joints go. Afterwards the method drops the comments tied to removed
        ' parts, cuts the outdoor-side links and clears the main tube and indoor unit inputs.
        For Each _bt As Branch In Me._branches
            If Not _bt.Shape Is Nothing Then
                Me._sdoPage.Shapes.Remove(_bt.Shape, True)
            End If
        Next
        Me._branches.Clear()
        For Each _tb As Tube In Me._tubes
            ' A tube shape is removed only if the page still holds it.
            If Not _tb.Shape Is Nothing AndAlso Me._sdoPage.Shapes.Contains(_tb.Shape) Then
                Me._sdoPage.Shapes.Remove(_tb.Shape, True)
            End If
        Next

        Me._tubes.Clear()


        If clearButtonPressed Then
            ' Runs backwards because flow selectors are removed from the collection inside the
            ' loop; counting forwards would skip the item after each removal.
            For i As Integer = Me._flowSelectors.Count - 1 To 0 Step -1
                Dim _fs As FlowSelector = Me._flowSelectors.ItemAt(i)
                If _fs.Master IsNot Nothing AndAlso Not _fs.Master.IsMulti Then
                    If Not _fs.Shape Is Nothing Then
                        Me._sdoPage.Shapes.Remove(_fs.Shape, True)
                    End If
                    ' A removed flow selector also takes its battery icon with it.
                    Me.RemoveBatteryIcon(_fs)
                    Me._flowSelectors.Remove(_fs)
                End If


            Next
        Else
            For Each _fs As FlowSelector In Me._flowSelectors
                If Not _fs.Shape Is Nothing Then
                    Me._sdoPage.Shapes.Remove(_fs.Shape, True)
                End If
                Me.RemoveBatteryIcon(_fs)
            Next

            Me._flowSelectors.Clear()
            For Each _mj As HeaderJoint In Me._headerJoints
                If Not _mj.Shape Is Nothing Then
                    Me._sdoPage.Shapes.Remove(_mj.Shape, True)
                End If
            Next

            Me._headerJoints.Clear()
        End If

        For Each _pm As PmvKit In Me._pmvKits
            If Not _pm.Shape Is Nothing Then
                Me._sdoPage.Shapes.Remove(_pm.Shape, True)
            End If

            If Not _pm.RoomNameShape Is Nothing Then
                Me._sdoPage.Shapes.Remove(_pm.RoomNameShape, True)
                ' A PMV kit's room name shape tagged with a Comment also removes that comment from
                ' the system's comment list.
                If Not _pm.RoomNameShape.Tag Is Nothing Then
                    Dim cmt As Comment = CType(_pm.RoomNameShape.Tag, Comment)
                    If Not (cmt Is Nothing) Then
                        _comments.Remove(cmt)
                    End If
                End If
            End If

        Next

        Me._pmvKits.Clear()

        For Each _bv As BallValve In Me._ballValves
            If Not _bv.Shape Is Nothing Then
                Me._sdoPage.Shapes.Remove(_bv.Shape, True)
            End If
        Next

        Me._ballValves.Clear()

        For Each _eo As EndCap In Me._endCaps
            If Not _eo.Shape Is Nothing Then
                Me._sdoPage.Shapes.Remove(_eo.Shape, True)
            End If
        Next

        Me._endCaps.Clear()

        For Each _sv As ShutoffValve In Me._shutoffValves
            If Not _sv.Shape Is Nothing Then
                Me._sdoPage.Shapes.Remove(_sv.Shape, True)
            End If
            Me.RemoveBatteryIcon(_sv)
        Next
        Me._shutoffValves.Clear()

        For Each _br As PageBreak In Me._pageBreaks
            If Not _br.Shape Is Nothing Then
                Me._sdoPage.Shapes.Remove(_br.Shape, True)
            End If
        Next

        Me._pageBreaks.Clear()

        ' Shapes left on the accessory and free-effect layers go by layer. Comments whose shapes
        ' sat on the free-effect layer are handled in the loop below, where the Contains check
        ' avoids removing a shape twice.
        Me._drawing.RemoveShapesByLayerKey(Me._sdoPage, ReservedLayerKeys.PipingAccessories)
        Me._drawing.RemoveShapesByLayerKey(Me._sdoPage, ReservedLayerKeys.FreeEffect)

        Dim cmtRemove As Boolean = False
        ' Each pass removes at most one comment and then leaves the For Each, so the collection is
        ' never changed while it is being enumerated. The Do loop repeats until a full pass
        ' removes nothing.
        Do

            cmtRemove = False
            For Each cmt As Comment In Me._comments
                ' A comment without a shape is dropped together with its lead line. The
                ' exception is a comment owned by a flow selector that the clear button keeps
                ' above (a multi one, or one without a master).
                If cmt.Shape Is Nothing Then
                    If clearButtonPressed AndAlso TypeOf cmt.OwnerObject Is FlowSelector AndAlso (CType(cmt.OwnerObject, FlowSelector).Master Is Nothing OrElse CType(cmt.OwnerObject, FlowSelector).Master.IsMulti) Then
                        Continue For
                    End If
                    If Not cmt.LeadLine Is Nothing Then
                        Me._sdoPage.Shapes.Remove(cmt.LeadLine, True)
                    End If
                    Me._comments.Remove(cmt)
                    cmtRemove = True
                    Exit For
                End If

                If CType(cmt.Shape, SdoShape).LayerKey = ReservedLayerKeys.indoorUnitComment _
                     OrElse CType(cmt.Shape, SdoShape).LayerKey = ReservedLayerKeys.FreeEffect Then

                    ' AndAlso binds tighter than OrElse here. The comment is removed unless the
                    ' clear button was pressed and its owner is a flow selector that was kept,
                    ' meaning one with no master or a multi master.
                    If Not clearButtonPressed OrElse Not TypeOf (cmt.OwnerObject) Is FlowSelector OrElse CType(cmt.OwnerObject, FlowSelector).Master IsNot Nothing AndAlso Not CType(cmt.OwnerObject, FlowSelector).Master.IsMulti Then
                        If Me._sdoPage.Shapes.Contains(CType(cmt.Shape, SdoShape).Key) Then
                            If Not cmt.LeadLine Is Nothing Then
                                Me._sdoPage.Shapes.Remove(cmt.LeadLine, True)
                            End If
                            Me._sdoPage.Shapes.Remove(cmt.Shape, True)
                        End If

                        Me._comments.Remove(cmt)

                        cmtRemove = True
                        Exit For
                    End If
                End If

            Next
        Loop While cmtRemove
        ' Without a set outdoor unit, all outdoor units lose their outputs. With one, only the
        ' outputs of the tee that connects the main pipe are cleared, and the outdoor units' own
        ' links stay.
        If Me._setOutdoorUnit Is Nothing Then
            For Each ou As OutdoorUnit In Me._outdoorUnits
                ou.OutItems.Clear()
            Next
        Else
            Dim masterBranchTee As Branch = Me._connection.GetMainPipeConnectTees
            If Not masterBranchTee Is Nothing Then
                masterBranchTee.OutItems.Clear()
            End If

        End If

        Me._mainTube = Nothing

        For Each iu As IndoorUnit In Me._indoorUnits
            iu.InItems.Clear()
        Next

        ' After the clear button, these are the flow selectors that were kept; their links are
        ' emptied so none points at a removed part.
        For Each fs As FlowSelector In Me._flowSelectors
            fs.InItems.Clear()

            fs.OutItems.Clear()
        Next

        For Each sv As ShutoffValve In Me._shutoffValves
            sv.InItems.Clear()
            sv.OutItems.Clear()
        Next
    End Sub

End Class
