' Merges the dialog's edited working copy of the document back into the live document, then
' re-lays out its VRF tubing systems. The piping button validates and may ask for a piping
' pattern. It then calls SaveData to move the copy's systems into _document, and on each eligible
' VRF system re-runs auto tubing, error checks and operation-mode assignment before closing with
' OK. SaveData rebuilds the list of unassigned indoor units, imports or reorders copied systems,
' drops systems that are not in the copy, and removes indoor-unit group names that no remaining
' unit, ventilator or ERV kit uses. Systems titled "Central Controls", "Ventilators" and "ERV" are
' handled separately from ordinary systems throughout.
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.R2Module
Imports VALVIRIO.SystemDrawing.Model.UnitConversion
Imports VALVIRIO.MultiLanguageUtility
Imports Belnedex.CadDrawing
Partial Public Class DesignDialog
    Inherits DialogBase
    ''' <summary>
    ''' Working copy the dialog edits; the design and piping buttons read it, and SaveData transfers
    ''' its systems into _document.
    ''' </summary>
    Private _documentCopy As Document
#Region "Private Controls"
#End Region 'Private Controls

#Region "Click Method"
    ''' <summary>
    ''' Acts only when the selected tree node carries a TubingSystem; that system is activated
    ''' before the property form opens on the copy.
    ''' </summary>
    Private Sub _designButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _designButton.Click
        If Not _comboTree.SelectedNode Is Nothing AndAlso TypeOf _comboTree.SelectedNode.Tag Is TubingSystem Then
            With CType(_comboTree.SelectedNode.Tag, TubingSystem)
                .Activate()
                Using fp As New FileProperty(_root, PropertyMode.Design, _documentCopy, Nothing, Nothing)
                    fp.StartPosition = FormStartPosition.CenterParent
                    fp.ShowDialog(Me)
                End Using
            End With
        End If
    End Sub

    Private Sub _pipingButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _pipingButton.Click
        ' Nothing happens, and the dialog stays open, while IsErrorCheck reports a problem.
        If Not IsErrorCheck() Then
            ' Pattern 0 is what gets stored when no system needs a pattern choice.
            Dim pp As PipingPattern = 0
            Dim hasFirstTwinVRFBC As Boolean = False
            ' Scans the copy, which holds the user's edits: one ordinary VRF system whose
            ' operation mode is still None is enough to require a pattern choice.
            For Each newTubingSystem In _documentCopy.TubingSystems
                If newTubingSystem.IsVRF AndAlso
                    Not newTubingSystem.Text = "Central Controls" AndAlso
                    Not newTubingSystem.Text = "Ventilators" AndAlso
                    Not newTubingSystem.Text = "ERV" AndAlso
                    newTubingSystem.OperationMode = OperationModeKeys.None Then
                    hasFirstTwinVRFBC = True
                    Exit For
                End If
            Next

            If hasFirstTwinVRFBC Then
                Dim pattern = New PipingPatternSelectDialog()
                pattern.Text = "Contoso Selection Tool"
                If pattern.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    pp = pattern.SelectPattern
                Else
                    ' Cancelling the pattern dialog leaves before SaveData, so _document is not
                    ' changed.
                    Exit Sub
                End If
            End If

            ' Must run before the loop, because _document holds the merged systems only after
            ' saving, and SaveData also refills _setDefaultTempIuList, which the loop reads.
            SaveData(True)
            For Each newTubingSystem In _document.TubingSystems
                ' Systems with FloorStructureH are skipped entirely, including the operation-mode
                ' assignment below.
                If newTubingSystem.IsVRF AndAlso newTubingSystem.FloorStructure <> FloorStructureKey.FloorStructureH Then
                    If Not newTubingSystem.Text = "Central Controls" AndAlso
                        Not newTubingSystem.Text = "Ventilators" AndAlso
                        Not newTubingSystem.Text = "ERV" Then
                        For Each newIndoorUnit In newTubingSystem.IndoorUnits
                            newIndoorUnit.Order = newIndoorUnit.IndexOf
                            If _setDefaultTempIuList.Contains(newIndoorUnit.Key) Then
                                newIndoorUnit.SetDefaultTemperature()
                            End If
                        Next
                        ' This reads the operation mode before it is overwritten further down, so
                        ' only systems that still had None get the chosen pattern; the others keep
                        ' theirs.
                        If newTubingSystem.OperationMode = OperationModeKeys.None Then
                            newTubingSystem.PipingPattern = pp
                        End If
                        ' Regenerates tubing, reruns post-open steps and refreshes results, then
                        ' clears the page's undo history and selection once the automatic layout
                        ' is done.
                        newTubingSystem.AutoTubing(False)
                        newTubingSystem.AfterOpenProcedure()
                        newTubingSystem.ErrorCheckClass.RefreshSystemResult(False)
                        newTubingSystem.SdoPage.UndoBuffers.Clear()
                        newTubingSystem.SdoPage.Selection.Clear()
                    End If
                    ' Applies to the special systems too. On create every system gets AutoMode;
                    ' otherwise the mode saved in _operationModeList for the key is restored,
                    ' falling back to AutoMode.
                    If _isCreate Then
                        newTubingSystem.OperationMode = OperationModeKeys.AutoMode
                    ElseIf _operationModeList.ContainsKey(newTubingSystem.Key) Then
                        newTubingSystem.OperationMode = _operationModeList(newTubingSystem.Key)
                    Else
                        newTubingSystem.OperationMode = OperationModeKeys.AutoMode
                    End If
                End If
            Next
            ' Document-wide check, run once after every system has been updated.
            _document.TubingSystems.ErrorCheck()

            If _isCreate Then
                _document.TubingSystems.ItemAt(0).Activate()
                _document.TubingSystems.ItemAt(0).RiseErrorChange()
            End If

            ' Flag set before closing with OK so the caller can tell piping was edited.
            _isEditPiping = True
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub
#End Region 'Click Method

#Region "Method"
    ''' <summary>
    ''' docをdocumentCopyに上書きする
    ''' </summary>
    Private Sub SaveData(ByVal isTubingSystemSave As Boolean)
        ' Units with no tubing system become the design list. Fresh-air units that no system in
        ' _document lists yet are queued for default temperatures; this check runs before the
        ' merge, so it sees the old systems.
        FollowerGrpOptimize(_iuList, False)
        _document.ForDesignIndoorUnits.Clear()
        _setDefaultTempIuList.Clear()
        For Each iu In _iuList
            If iu.TubingSystem Is Nothing Then
                _document.ForDesignIndoorUnits.Add(iu)
            ElseIf (iu.TubingSystem.SystemDivision IsNot Nothing AndAlso iu.TubingSystem.SystemDivision.IsFreshAir()) Then
                Dim check As Boolean = True
                For Each ts In _document.TubingSystems
                    If ts.IndoorUnits.Contains(iu.Key) Then
                        check = False
                        Exit For
                    End If
                Next
                If check Then
                    _setDefaultTempIuList.Add(iu.Key)
                End If
            End If
        Next

        If isTubingSystemSave Then
            ' Remembered so activation can be restored after systems are replaced or removed; an
            ' active system must exist here.
            Dim activeKey As Integer = _document.ActiveSystem.Key
            Dim newTubingSystemList As New List(Of Integer)
            Dim newGroupNameList As New List(Of String)
            Dim centralControlKey As Integer = 0
            Dim ventilatorsKey As Integer = 0

            ' The special systems are not merged. The keys of the "Ventilators" and "ERV" systems
            ' are recorded for the group handling below and stay 0 if those systems are absent.
            For Each DocumentCopyTubingSystem In _documentCopy.TubingSystems
                Select Case DocumentCopyTubingSystem.Text
                    Case "Central Controls"
                        Continue For
                    Case "Ventilators"
                        ventilatorsKey = DocumentCopyTubingSystem.Key
                        Continue For
                    Case "ERV"
                        centralControlKey = DocumentCopyTubingSystem.Key
                        Continue For
                    Case Else

                End Select
                Dim newTubingSystem As TubingSystem = Nothing
                ' New, unpiped or freshly created VRF systems are inserted and imported whole. An
                ' existing one is updated in place and moved to the copy's position: copy index 2
                ' with live index 4 means it is removed and reinserted at 2.
                If DocumentCopyTubingSystem.FloorStructure = FloorStructureKey.None Then
                    If Not DocumentCopyTubingSystem.IsVRF Then
                        newTubingSystem = _document.TubingSystems(DocumentCopyTubingSystem.Key)
                    Else
                        If _isCreate OrElse Not _document.TubingSystems.Contains(DocumentCopyTubingSystem.Key) OrElse DocumentCopyTubingSystem.OperationMode = OperationModeKeys.None Then
                            newTubingSystem = _document.TubingSystems.Insert(_document.TubingSystems.GetNextIndex(), DocumentCopyTubingSystem.Text)
                            newTubingSystem.Import(DocumentCopyTubingSystem, False, False, True)
                        Else
                            newTubingSystem = _document.TubingSystems(DocumentCopyTubingSystem.Key)
                            DesignImport(newTubingSystem, DocumentCopyTubingSystem)
                            If DocumentCopyTubingSystem.IndexOf <> newTubingSystem.IndexOf Then
                                _document.TubingSystems.Remove(newTubingSystem.Key)
                                _document.TubingSystems.Insert(DocumentCopyTubingSystem.IndexOf, newTubingSystem)
                            End If
                        End If
                    End If

                    If _isCreate Then
                        ' The units-per-row value is taken from the numeric control only when
                        ' creating.
                        newTubingSystem.UnitPerLow = Convert.ToInt32(TextTools.GetNumValue(_unitPerRowNumericUpDown, False))
                    End If
                Else
                    ' Systems with a floor structure are taken from _document by key as they are,
                    ' so they must already exist there.
                    newTubingSystem = _document.TubingSystems(DocumentCopyTubingSystem.Key)
                End If

                ' The key marks the system as kept for pruning. Group names of the copy's indoor
                ' units are registered in the document and counted as in use.
                newTubingSystemList.Add(newTubingSystem.Key)
                For Each newIndoorUnit In DocumentCopyTubingSystem.IndoorUnits
                    If newIndoorUnit.GroupName.Length > 0 Then
                        If Not _document.IndoorUnitGroups.ContaintsName(newIndoorUnit.GroupName) Then
                            _document.IndoorUnitGroups.AddNewName(newIndoorUnit.GroupName)
                        End If
                        If Not newGroupNameList.Contains(newIndoorUnit.GroupName) Then
                            newGroupNameList.Add(newIndoorUnit.GroupName)
                        End If
                    End If
                Next
            Next

            ' Cancelled heat-exchange or ERV-kit grouping clears every ventilator or ERV kit group
            ' listed in _cancelGroupList, before those names are counted as in use.
            If _isCancelGroupHeatExchange OrElse _isCancelGroupERVkit Then
                For Each newTubingSystem In _document.TubingSystems
                    If _isCancelGroupHeatExchange AndAlso newTubingSystem.Key = ventilatorsKey Then
                        For Each newVentilator In newTubingSystem.Ventilators
                            For Each cancelGroupName In _cancelGroupList
                                If newVentilator.GroupName.Equals(cancelGroupName) Then
                                    newVentilator.GroupName = ""
                                    newVentilator.GroupControl = GroupControlStats.None
                                End If
                            Next
                        Next
                    End If
                    If _isCancelGroupERVkit AndAlso newTubingSystem.Key = centralControlKey Then
                        For Each newERV In newTubingSystem.ERVKits
                            For Each cancelGroupName In _cancelGroupList
                                If newERV.GroupName.Equals(cancelGroupName) Then
                                    newERV.GroupName = ""
                                    newERV.GroupControl = GroupControlStats.None
                                End If
                            Next
                        Next
                    End If
                Next
            End If

            ' Group names still held by ventilators and ERV kits stay in use even when no indoor
            ' unit has them.
            For Each newVentilator In _document.TubingSystems(ventilatorsKey).Ventilators
                If newVentilator.GroupName.Length > 0 Then
                    If Not newGroupNameList.Contains(newVentilator.GroupName) Then
                        newGroupNameList.Add(newVentilator.GroupName)
                    End If
                End If
            Next
            For Each newERVKit In _document.TubingSystems(centralControlKey).ERVKits
                If newERVKit.GroupName.Length > 0 Then
                    If Not newGroupNameList.Contains(newERVKit.GroupName) Then
                        newGroupNameList.Add(newERVKit.GroupName)
                    End If
                End If
            Next

            ' Walks backwards because removing a system shifts the positions of the ones after it.
            For i As Integer = _document.TubingSystems.Count - 1 To 0 Step -1
                Dim newTubingSystem = _document.TubingSystems.ItemAt(i)
                If Not newTubingSystem.Text = "Central Controls" _
                    AndAlso Not newTubingSystem.Text = "Ventilators" _
                    AndAlso Not newTubingSystem.Text = "ERV" _
                    AndAlso Not newTubingSystemList.Contains(newTubingSystem.Key) Then
                    For Each newIndoorUnit In newTubingSystem.IndoorUnits
                        ' Names held with AllUnits control by units of a removed system are
                        ' dropped from the in-use list, so those groups are deleted below.
                        If newIndoorUnit.GroupControl = GroupControlStats.AllUnits Then
                            If newGroupNameList.Contains(newIndoorUnit.GroupName) Then
                                newGroupNameList.Remove(newIndoorUnit.GroupName)
                            End If
                        End If
                    Next
                    _document.TubingSystems.Remove(newTubingSystem)
                End If
            Next

            ' Names are gathered first and removed afterwards, which avoids changing Dict while
            ' its keys are being enumerated.
            Dim removeGroupNameList As New List(Of String)

            For Each oldGroupName In _document.IndoorUnitGroups.Dict.Keys
                If Not newGroupNameList.Contains(oldGroupName) Then
                    removeGroupNameList.Add(oldGroupName)
                End If
            Next

            ' Each unused group is deleted, and any indoor unit still naming it loses its group
            ' name and group control.
            For Each removeGroupName In removeGroupNameList
                _document.IndoorUnitGroups.Remove(removeGroupName)
                For Each newTubingsystem In _document.TubingSystems
                    For Each newIndoorUnit In newTubingsystem.IndoorUnits
                        If newIndoorUnit.GroupName = removeGroupName Then
                            newIndoorUnit.GroupName = String.Empty
                            newIndoorUnit.GroupControl = GroupControlStats.None
                        End If
                    Next
                Next
            Next

            ' Restores the previously active system; if it was removed, the first system is
            ' activated, which assumes at least one remains.
            If _document.TubingSystems.Contains(activeKey) Then
                _document.TubingSystems(activeKey).Activate()
            Else
                _document.TubingSystems.ItemAt(0).Activate()
            End If

        End If
    End Sub


#End Region 'Method

End Class


