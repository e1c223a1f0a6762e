' Manages output profiles for the print dialog: named sets of per-report option states, kept in
' _activeProfiles, listed in profilesGrid and edited through the check boxes of profileTreeView.
' The tree must be built first, with one root node per available report, before the grid is filled
' from the application configuration and the first profile is loaded into the tree. Grid row
' changes load the chosen profile, and toolbar buttons create, save, reload or delete profiles;
' each of these rebuilds the grid through SetProfiles. The shared _profileNotProcess flag is
' raised around programmatic row changes so that the RowColChange handler does not load a profile
' a second time. While the flag is set, BeforeCheck also accepts check changes below the top
' level.
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class PrintDialog
    Inherits DialogBase

#Region "Property"

#End Region

#Region "Profile"

    ''' <summary>
    ''' Creates a profile with the given name and seeds one option-state list per root tree node,
    ''' keyed by report number. Existing keys are overwritten, so if two nodes share a key, the node
    ''' later in the tree decides the stored list.
    ''' </summary>
    Private Sub NewProfile(ByVal newName As String)
        _activeProfile = _activeProfiles.Add
        _activeProfile.Name = newName
        For Each n As TreeNode In profileTreeView.Nodes
            Dim rp = TryCast(n.Tag, ReportObject)
            If rp Is Nothing Then
                ' Root nodes that are not reports are sub-report nodes. Their list holds
                ' OptionIndex + 1 entries, all False; for example, OptionIndex 0 gives a single
                ' False.
                Dim srp = TryCast(n.Tag, SubReportObject)
                Dim bl = New List(Of Boolean)
                For i = 0 To srp.OptionIndex
                    bl.Add(False)
                Next
                If _activeProfile.OptionState.ContainsKey(srp.MainNo) Then
                    _activeProfile.OptionState(srp.MainNo) = bl
                Else
                    _activeProfile.OptionState.Add(srp.MainNo, bl)
                End If
                Continue For
            End If
            Dim oblist As New List(Of Boolean)
            ' The Leed report gets _outdoorIndoorProfileItemCnt + 1 True entries instead of its
            ' option defaults; a count of 3 gives four True values. Every other report copies the
            ' DefaultValue of each option in order.
            If rp.No = GlobalModule.ReportNo.LeedReport Then
                For i = 0 To _outdoorIndoorProfileItemCnt
                    oblist.Add(True)
                Next
            Else
                For Each ob In rp.Options
                    oblist.Add(ob.DefaultValue)
                Next
            End If
            If _activeProfile.OptionState.ContainsKey(rp.No) Then
                _activeProfile.OptionState(rp.No) = oblist
            Else
                _activeProfile.OptionState.Add(rp.No, oblist)
            End If
        Next
        ExcludReport()
        SetProfiles()

        ' The flag keeps the RowColChange handler from loading a profile while the last row is
        ' selected; the new profile is then loaded explicitly below.
        _profileNotProcess = True
        profilesGrid.Row = profilesGrid.Rows.Count - 1
        _profileNotProcess = False
        LoadProfile(_activeProfile)
    End Sub

    ''' <summary>
    ''' Only detaches the active profile from the collection and clears it. Callers must call
    ''' SetProfiles afterwards to refresh the grid.
    ''' </summary>
    Private Sub RemoveProfile()
        If _activeProfile IsNot Nothing Then
            If _activeProfiles.Contains(_activeProfile) Then _activeProfiles.Remove(_activeProfile)
            _activeProfile = Nothing
        End If
    End Sub

    Private Sub _saveStripButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles _saveStripButton.Click
        If _activeProfile IsNot Nothing Then
            ' SetProfiles runs after saving so the grid reflects the saved profile.
            SaveProfile()
            SetProfiles()
        End If
    End Sub

    Private Sub _newStripButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles _newStripButton.Click
        ' An empty name opens the property dialog for a new profile. The new profile is added only
        ' when the user confirms with OK.
        Dim d As New OutputProfileProperty(_root, "")
        If d.ShowDialog(Me) = DialogResult.OK Then
            NewProfile(d.ProfileName)
            profileTreeView.SelectedNode = profileTreeView.TopNode
            profileTreeView.Focus()
        End If
        d.Dispose()
    End Sub

    Private Sub _cancelStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelStripButton.Click
        ' Re-applies the stored state of the active profile to the tree through LoadProfile.
        If _activeProfile IsNot Nothing Then LoadProfile(_activeProfile)
    End Sub

    Private Sub _removeStripButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles _removeStripButton.Click
        With profilesGrid
            ' Rows below Rows.Fixed are header rows, so equal counts mean there are no profiles to
            ' delete.
            If .Rows.Count = .Rows.Fixed Then Exit Sub

            If _activeProfile IsNot Nothing Then
                ' Any answer other than No goes ahead with the deletion.
                If MsgBox(getString("D0053M0010"), MsgBoxStyle.YesNo, Name) <> MsgBoxResult.No Then
                    Dim curRow = .Row
                    RemoveProfile()
                    SetProfiles()
                    _profileNotProcess = True
                    ' After the rebuild, the old row index is kept if it still exists, so the next
                    ' profile moves into that place. Example: with one header row and profiles in
                    ' rows 1 to 3, deleting row 2 keeps row 2, which now holds the former third
                    ' profile. Deleting row 3 falls back to the new last row, 2. With no profiles
                    ' left, the row becomes -1.
                    If curRow >= 0 AndAlso curRow <= .Rows.Count - 1 Then
                        .Row = curRow
                    ElseIf .Rows.Count > .Rows.Fixed Then
                        .Row = .Rows.Count - 1
                    Else
                        .Row = -1
                    End If
                    _profileNotProcess = False
                    _activeProfile = Nothing
                    ' The active profile is read back from the user data of the selected row. It
                    ' stays Nothing when no row is selected and is still passed to LoadProfile.
                    If .Row > -1 Then _activeProfile = TryCast(.GetUserData(.Row, 0), Model.OutputProfile)
                    LoadProfile(_activeProfile)
                End If
            End If
        End With
    End Sub

    Private Sub profilesGrid_RowColChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles profilesGrid.RowColChange
        If _profileNotProcess Then Exit Sub

        With profilesGrid
            ' Header rows carry no profile and are ignored.
            If .Row < .Rows.Fixed Then Exit Sub

            _activeProfile = TryCast(.GetUserData(.Row, 0), Model.OutputProfile)
            If _activeProfile IsNot Nothing Then
                LoadProfile(_activeProfile)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Double-clicking a profile name in the first column opens the property dialog pre-filled with
    ''' that name, and renames the profile on OK. Header rows and other columns are ignored.
    ''' </summary>
    Private Sub profilesGrid_BeforeDoubleClick(ByVal sender As System.Object, ByVal e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles profilesGrid.BeforeDoubleClick
        With profilesGrid
            Dim ht = .HitTest(e.X, e.Y)
            If ht.Column <> 0 OrElse ht.Row < .Rows.Fixed Then Exit Sub

            Dim profile = CType(.GetUserData(ht.Row, ht.Column), Model.OutputProfile)
            Dim d As New OutputProfileProperty(_root, profile.Name)
            If d.ShowDialog(Me) = DialogResult.OK Then
                profile.Name = d.ProfileName
                SetProfiles()
            End If
            d.Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Checking or unchecking "select all" applies that state to every top-level node. Each change
    ''' still goes through BeforeCheck, so reports with a fixed check state keep it. BeginUpdate and
    ''' EndUpdate suppress redrawing during the loop.
    ''' </summary>
    Private Sub selectAllProfileCheck_CheckStateChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles selectAllProfileCheck.CheckStateChanged
        If _profileNotProcess Then Exit Sub

        With profileTreeView
            .BeginUpdate()
            For Each n As TreeNode In .Nodes
                n.Checked = selectAllProfileCheck.Checked
            Next
            .SelectedNode = profileTreeView.Nodes(0)
            profileTreeView.Nodes(0).EnsureVisible()
            .EndUpdate()
        End With

    End Sub

    ''' <summary>
    ''' Decides whether a node's check box may change. A report node with a FixedChecked value is
    ''' locked. Other top-level nodes are always allowed. While _profileNotProcess is set, changes
    ''' below the top level are allowed.
    ''' </summary>
    Private Sub TreeView_BeforeCheck(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs)
        Dim n = TryCast(e.Node.Tag, ReportObject)
        If n IsNot Nothing Then
            If n.FixedChecked.HasValue Then
                e.Cancel = True
            End If
        Else
            If e.Node.Parent Is Nothing OrElse _profileNotProcess Then Exit Sub

            ' A direct child of a report node may change only while that report is checked.
            n = TryCast(e.Node.Parent.Tag, ReportObject)
            If n IsNot Nothing Then
                If Not e.Node.Parent.Checked Then
                    e.Cancel = True
                End If
            Else
                ' For deeper nodes, the decision is deferred to IsChangeNestNode and
                ' IsFixedCheckedChildNode, based on the parent node.
                If Not IsChangeNestNode(e.Node.Parent) Then
                    e.Cancel = True
                ElseIf IsFixedCheckedChildNode(e.Node.Parent) Then
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    Private Sub TreeView_BeforeCheck_Old(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs)
        Dim n = TryCast(e.Node.Tag, ReportObject)
        If n IsNot Nothing Then
            If n.FixedChecked.HasValue Then e.Cancel = True
        Else
            If e.Node.Parent Is Nothing OrElse _profileNotProcess Then Exit Sub

            n = TryCast(e.Node.Parent.Tag, ReportObject)
            If n IsNot Nothing AndAlso Not e.Node.Parent.Checked Then e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Selects the node that was toggled, then recolours option nodes from its check state. When
    ''' _isCheckUseRootNode is set, the whole report subtree is recoloured from its root node
    ''' instead.
    ''' </summary>
    Private Sub TreeView_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        With profileTreeView
            If e.Node IsNot .SelectedNode Then
                .SelectedNode = e.Node
            End If

            ' from tree node to root
            Dim node As TreeNode = .SelectedNode
            If Not node.Parent Is Nothing AndAlso _isCheckUseRootNode Then
                node = GetRootNode(node)
            End If
            SetOptionColorNestNode(node, node.Checked)

            Dim ps As ReportObject = TryCast(node.Tag, ReportObject)
            ' For the Leed report, these fixed paths into its option subtree are greyed out after
            ' the general recolouring; running them earlier would let that recolouring overwrite
            ' them. The indices rely on the exact option layout that AddProfileReportOptionNodes
            ' builds for this report.
            If Not ps Is Nothing AndAlso ps.No = ReportNo.LeedReport Then
                node.Nodes(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Nodes(0).ForeColor = SystemColors.ActiveBorder
                node.Nodes(0).Nodes(0).Nodes(5).Nodes(0).Nodes(0).Nodes(1).ForeColor = SystemColors.ActiveBorder
                'CertificateHeadingDisplay
                node.Nodes(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Nodes(0).ForeColor = SystemColors.ActiveBorder
                node.Nodes(0).Nodes(0).Nodes(5).Nodes(0).Nodes(1).Nodes(1).ForeColor = SystemColors.ActiveBorder
                node.Nodes(0).Nodes(0).Nodes(5).Nodes(1).Nodes(0).ForeColor = SystemColors.ActiveBorder
                node.Nodes(0).Nodes(0).Nodes(5).Nodes(1).Nodes(1).ForeColor = SystemColors.ActiveBorder
                'SDAStatementOnTheTitlePage
                node.Nodes(1).Nodes(1).Nodes(2).Nodes(0).ForeColor = SystemColors.ActiveBorder
                node.Nodes(1).Nodes(1).Nodes(2).Nodes(1).ForeColor = SystemColors.ActiveBorder
                'CertificateBasisOfEconomizerEffectivenessAtFullLoad
                node.Nodes(1).Nodes(1).Nodes(3).Nodes(0).ForeColor = SystemColors.ActiveBorder
                node.Nodes(1).Nodes(1).Nodes(3).Nodes(1).ForeColor = SystemColors.ActiveBorder
                node.Nodes(1).Nodes(1).Nodes(3).Nodes(2).ForeColor = SystemColors.ActiveBorder
                'CertificateBasisOfEconomizerEffectivenessAtPartLoad
                node.Nodes(1).Nodes(1).Nodes(4).Nodes(0).ForeColor = SystemColors.ActiveBorder
                node.Nodes(1).Nodes(1).Nodes(4).Nodes(1).ForeColor = SystemColors.ActiveBorder
                node.Nodes(1).Nodes(1).Nodes(4).Nodes(2).ForeColor = SystemColors.ActiveBorder
                'SpecificationSheetDisplay
                node.Nodes(1).Nodes(1).Nodes(6).Nodes(0).ForeColor = SystemColors.ActiveBorder
                node.Nodes(1).Nodes(1).Nodes(6).Nodes(1).ForeColor = SystemColors.ActiveBorder
                node.Nodes(1).Nodes(1).Nodes(6).Nodes(2).ForeColor = SystemColors.ActiveBorder
            End If

        End With
    End Sub

    Private Sub TreeView_AfterCheck_Old(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        With profileTreeView
            If e.Node IsNot .SelectedNode Then
                .SelectedNode = e.Node
            End If

            For Each n As TreeNode In e.Node.Nodes
                SetOptionColor(n, e.Node.Checked)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Top-level nodes can always be selected. A child node is selectable only when
    ''' IsChangeNestNode and IsFixedCheckedChildNode, based on its parent, allow it.
    ''' </summary>
    Private Sub TreeView_BeforeSelect(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs)
        If Not e.Node.Parent Is Nothing Then
            If Not IsChangeNestNode(e.Node.Parent) Then
                e.Cancel = True
            ElseIf IsFixedCheckedChildNode(e.Node.Parent) Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub TreeView_BeforeSelect_Old(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs)
        If Not e.Node.Parent Is Nothing AndAlso Not e.Node.Parent.Checked Then
            e.Cancel = True
        End If
    End Sub

    Private Sub TreeView_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button <> Windows.Forms.MouseButtons.Left Then
            Exit Sub
        End If

        ' A left click on a node's label toggles its check box, just as a click on the box itself
        ' would, and still passes through BeforeCheck.
        With profileTreeView.HitTest(e.Location)
            If .Location = TreeViewHitTestLocations.Label Then
                .Node.Checked = Not .Node.Checked
            End If
        End With
    End Sub

    ''' <summary>
    ''' The tree must be built first so that LoadProfile has nodes to apply a profile to. The grid
    ''' then imports the stored profiles.
    ''' </summary>
    Private Sub InitialProfile()
        ' initial destination TreeView
        InitialProfileReportList()
        ' initial profile grid
        InitialProfilesGrid()
        ' load first profile

        With profilesGrid
            If .Rows.Count > .Rows.Fixed Then
                ' When profiles exist, the first one becomes active and its grid row is selected
                ' without firing the row-change handler, because LoadProfile follows directly.
                ' Otherwise _activeProfile stays Nothing, as InitialProfilesGrid left it.
                _activeProfile = _activeProfiles.ItemAt(0)

                _profileNotProcess = True '20130207 save current selected profile
                .Row = .Rows.Fixed
                _profileNotProcess = False '20130207 save current selected profile
            End If
        End With
        LoadProfile(_activeProfile)
        AddExcluded()
    End Sub

    ''' <summary>
    ''' Adds one root node per report in display order. Each report's index is its position at the
    ''' time it is added, so the order of these calls and the conditions around them decide the
    ''' indices.
    ''' </summary>
    Private Sub InitialProfileReportList()
        With profileTreeView
            .BeginUpdate()
            .Nodes.Clear()
            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.ParameterHiddenSheet)
            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.ProjectSummary)
            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.DecisionTree)
            ' The certificate report is added as fixed-checked, so its check box cannot be
            ' toggled. A sub-report node for its option 0 follows directly after it.
            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.CertificateReport, True)
            AddProfileSubReportNode(.Nodes, GlobalModule.ReportNo.CertificateReport, 0, getString("D0081F0021"))
            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.CoolingReport)
            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.HeatingReport)
            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.CoefficientDerateReport)
            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.EnergyConsumptionReport)
            If Not String.IsNullOrWhiteSpace(_otherSystemName) Then
                AddProfileReportNode(.Nodes, GlobalModule.ReportNo.OtherSystemAirCOEDS)
            End If
            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.TCEDReportCoolingMaximum)

            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.TCEDReportHeatingRegionalMaximum)
            ' jira-341
            If Not RootConstants.IsSimpleMode Then
                AddProfileReportNode(.Nodes, GlobalModule.ReportNo.TCEDReport)
            End If
            ' jira-341

            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.RSTable)

            If _isOutputDxKit Then
                AddProfileReportNode(.Nodes, GlobalModule.ReportNo.DXDrawing)
            End If

            If _contentFlexAirStand Then
                AddProfileReportNode(.Nodes, GlobalModule.ReportNo.FlexAirStand)
            End If

            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.SystemTCGDrawing)
            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.SystemDetailDrawing)

            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.OtherSystemAirAreaAndFlowRate)
            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.OtherSystemAirDuct)
            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.OtherSystemAirSummary)
            If _isOutputPartLoadTable Then
                AddProfileReportNode(.Nodes, GlobalModule.ReportNo.PartLoadTable)
            End If

            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.IndoorReport)
            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.OutdoorReport)

            If _outputMode <> GlobalModule.OutputMode.Investigation Then
                AddProfileReportNode(.Nodes, GlobalModule.ReportNo.OutdoorIndoorTable)
                AddProfileReportNode(.Nodes, GlobalModule.ReportNo.OutdoorIndoorSiteRepresentative)
            End If

            If _outputMode = GlobalModule.OutputMode.Investigation Then
                AddProfileReportNode(.Nodes, GlobalModule.ReportNo.CircuitSchematicChart)
                AddProfileReportNode(.Nodes, GlobalModule.ReportNo.TypicalSchematicChart)
                AddProfileReportNode(.Nodes, GlobalModule.ReportNo.RefrigerantPipeSizing)
                AddProfileReportNode(.Nodes, GlobalModule.ReportNo.SelectionPipeSize)
                If Not String.IsNullOrWhiteSpace(_otherSystemName) Then
                    AddProfileReportNode(.Nodes, GlobalModule.ReportNo.OtherSystemSchematicChart)
                End If

            End If
            ' Save and Load Input Data

            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.ReportOutput_Prm31)
            'PDF output option
            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.ReportOutput_Prm32)
            'Profile-SaveLoad_DataInput Fixed Checkbox
            AddProfileReportNode(.Nodes, GlobalModule.ReportNo.ReportOutput_Prm33)
            'Installation diagram
            If _isOutputInstDiag Then
                AddProfileReportNode(.Nodes, GlobalModule.ReportNo.InstallationDiagram)
            End If

            ' The Leed report is offered only for builds whose region is one of these three, and
            ' only in investigation or detailed-specification mode.
            Dim region = GlobalModule.GetBuildRegionKey()
            If region = GlobalModule.FirstRegionKeys.Japan OrElse region = GlobalModule.FirstRegionKeys.India OrElse region = GlobalModule.FirstRegionKeys.MiddleEast Then
                ' jira-352
                If (_outputMode = OutputMode.Investigation OrElse _outputMode = OutputMode.DetailedSpecification) Then
                    ' jira-352
                    AddProfileReportNode(.Nodes, GlobalModule.ReportNo.LeedReport)

                End If
            End If

            ' add handlers
            .ExpandAll()
            ' Handlers are attached only after all nodes have been added and their initial check
            ' states set, so building the tree triggers none of them.
            .SelectedNode = .TopNode
            AddHandler .BeforeCheck, AddressOf TreeView_BeforeCheck
            AddHandler .AfterCheck, AddressOf TreeView_AfterCheck
            AddHandler .BeforeSelect, AddressOf TreeView_BeforeSelect
            AddHandler .MouseDown, AddressOf TreeView_MouseDown
            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Resets the grid to its header rows and replaces _activeProfiles with a copy imported from
    ''' the application configuration.
    ''' </summary>
    Private Sub InitialProfilesGrid()
        With profilesGrid
            ' initialise profiles
            .Cols(0).Caption = getString("D0027F0001")
            .Rows.Count = .Rows.Fixed
            _activeProfiles = New OutputProfiles()
            _activeProfiles.Import(_document.AppConfig.OutputProfiles)
            _activeProfile = Nothing
            ' Profiles with blank names are dropped. The loop walks backwards so each RemoveAt
            ' leaves the indices still to be visited unchanged; for example, with [A, blank, B],
            ' index 2 is kept, index 1 is removed and index 0 is kept.
            For i = _activeProfiles.Count - 1 To 0 Step -1
                If String.IsNullOrWhiteSpace(_activeProfiles.ItemAt(i).Name) Then _activeProfiles.RemoveAt(i)
            Next
            SetProfiles()
        End With
    End Sub

    ''' <summary>
    ''' The node key is the report enum name and its text is the report's display string. The node
    ''' starts checked only if the report has a fixed value of True, and the report's option nodes
    ''' are added beneath it.
    ''' </summary>
    Private Sub AddProfileReportNode(ByRef nodes As TreeNodeCollection, ByVal rptNo As GlobalModule.ReportNo, Optional ByVal fixedValue As Boolean? = Nothing)
        Dim rp = GetProfileReport(rptNo, nodes.Count, fixedValue)
        Dim n = nodes.Add(rp.No.ToString, rp.ToString)
        n.Tag = rp
        n.Checked = rp.FixedChecked.GetValueOrDefault(False)
        AddProfileReportOptionNodes(n, rp)
    End Sub

    ''' <summary>
    ''' Sub-report nodes get no option children and start unchecked. Their index is the current
    ''' count of top-level nodes.
    ''' </summary>
    Private Sub AddProfileSubReportNode(ByRef nodes As TreeNodeCollection, ByVal rptNo As GlobalModule.ReportNo, ByVal optionIndex As Integer, ByVal name As String)
        Dim rp = New SubReportObject(rptNo, nodes.Count, optionIndex, name)
        Dim n = nodes.Add(name, name)
        n.Tag = rp
    End Sub

    Private Function GetProfileReport(ByVal rptNo As GlobalModule.ReportNo, ByVal rptIdx As Integer, Optional ByVal fixedValue As Boolean? = Nothing) As ReportObject
        ' The fixed-value constructor is used only when a fixed check state was supplied.
        Return If(fixedValue.HasValue, New ReportObject(rptNo, rptIdx, GetReportName(rptNo), fixedValue.Value), New ReportObject(rptNo, rptIdx, GetReportName(rptNo)))
    End Function

#End Region
End Class
