' Helpers for the design dialog that keep indoor-unit grouping, the indoor-unit combo grid, tree
' expansion state and output-file checks in step with the document. CancelGroup records the group
' names of the given indoor units and clears them. It then scans the copied document's tubing
' systems, flagging when a ventilator or ERV kit shares a cleared name and clearing that name from
' other units in _iuList. SetIndoorUnitList stores each row's _iuList index in the grid's column-0
' user data, and SetUpDownEnabled later reads it back to enable or disable the ordering buttons.
' GetExpandNodeList and GetFullPathNode both work on TreeNode.FullPath strings, so a collected
' path can be looked up again in a tree.
Imports System.IO
Imports System.Windows.Forms.ToolStripItem
Imports VALVIRIO.SystemDrawing.Common
Imports VALVIRIO.SystemDrawing.Model
Imports OBDALIA.Windows
Imports OBDALIA.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports MultiLanguage
Imports C1.C1Pdf
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports C1.Win.C1Input
Imports C1.Win.C1Command
Imports ST.ACET.SystemDrawing.Model
Imports Aspose.Pdf.Operators
Imports VALVIRIO.SystemDrawing.Worksheets
Imports Belnedex.ExBook
Imports Aspose.Pdf.Drawing
Imports ExcelCreator
Imports Belnedex.ExBook.EC
Imports System.Drawing.Drawing2D

Partial Public Class DesignDialog
    Inherits DialogBase


    ''' <summary>
    ''' _cancelGroupList is replaced on every call. The two heat-exchange and ERV flags are only
    ''' ever set to True here and are never reset, so once set they stay set.
    ''' </summary>
    Private Sub CancelGroup(ByVal indoorUnitList As List(Of IndoorUnit))
        _cancelGroupList = New List(Of String)
        '+++iu
        For Each iu As IndoorUnit In indoorUnitList
            _cancelGroupList.Add(iu.GroupName)
            iu.GroupName = String.Empty
            iu.GroupControl = GroupControlStats.None
        Next
        For Each ts As Model.TubingSystem In _documentCopy.TubingSystems
            ' Systems are told apart by their Text. "Central Controls" is ignored. The Case Else
            ' pass repeats for every other system, but after the first pass the matching units
            ' already have empty names, so later passes change nothing further.
            Select Case ts.Text
                Case "Central Controls"
                Case "Ventilators"
                    ' Continue For here moves on to the next tubing system, not the next
                    ' ventilator.
                    If ts.Ventilators Is Nothing Then Continue For
                    For Each ven As Model.Ventilator In ts.Ventilators
                        For Each cancelGroupName As String In _cancelGroupList
                            If ven.GroupName.Equals(cancelGroupName) AndAlso Not _isCancelGroupHeatExchange Then
                                _isCancelGroupHeatExchange = True
                                Exit For
                            End If
                        Next
                        ' The inner Exit For leaves only the group-name loop; this check stops
                        ' scanning the remaining ventilators once a match is found.
                        If _isCancelGroupHeatExchange Then Exit For
                    Next
                Case "ERV"
                    If ts.ERVKits Is Nothing Then Continue For
                    For Each ervkit As Model.ERVKit In ts.ERVKits
                        For Each cancelGroupName As String In _cancelGroupList
                            If ervkit.GroupName.Equals(cancelGroupName) AndAlso Not _isCancelGroupERVkit Then
                                _isCancelGroupERVkit = True
                                Exit For
                            End If
                        Next
                        ' Same two-level exit as for ventilators, applied to ERV kits.
                        If _isCancelGroupERVkit Then Exit For
                    Next
                Case Else
                    '+++iu
                    For Each iu As IndoorUnit In _iuList
                        For Each cancelGroupName As String In _cancelGroupList
                            If iu.GroupName.Equals(cancelGroupName) Then
                                iu.GroupName = String.Empty
                                iu.GroupControl = GroupControlStats.None
                            End If
                        Next
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Returns False if the user cancels or the save fails. Returns True when there is no document,
    ''' it is already saved, the user answers No, or the save succeeds. On Yes, SaveData(True) runs
    ''' first; for a newly created design, every tubing system is marked Added before Save is
    ''' called.
    ''' </summary>
    Protected Function DocumentCloseValidation() As Boolean
        Dim result As Boolean = True
        If _document IsNot Nothing Then
            If Not _document.Saved Then
                Dim ans As DialogResult = MessageBox.Show(String.Format(getString("D0001M0010"), _document.Text), Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                If ans <> DialogResult.Cancel Then
                    If ans = DialogResult.Yes Then
                        SaveData(True)
                        If _isCreate Then
                            For Each tubingSystem In _document.TubingSystems
                                tubingSystem.OperationMode = OperationModeKeys.Added
                            Next
                        End If
                        If Not _document.Save Then
                            result = False
                        End If
                    End If
                Else
                    result = False
                End If
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' When the node carries no tubing system, the grid is filled only if the tree's selected node
    ''' holds an indoor unit. The system is then taken from the node's parent; without one the
    ''' method exits and leaves the grid as it was.
    ''' </summary>
    Private Sub SetIndoorUnitList(ByVal treeNode As TreeNode)
        If treeNode Is Nothing Then Exit Sub
        If _documentCopy.ForDesignIndoorUnits.Count = 0 Then Exit Sub
        If treeNode.Tag Is Nothing Then
            _comboIuGrid.Rows.Count = _comboIuGrid.Rows.Fixed
        End If
        Dim tubingSystem As TubingSystem = TryCast(treeNode.Tag, TubingSystem)
        If tubingSystem Is Nothing Then
            If TypeOf _comboTree.SelectedNode.Tag IsNot IndoorUnit Then
                _comboIuGrid.Rows.Count = _comboIuGrid.Rows.Fixed
                Exit Sub
            End If
            If treeNode.Parent IsNot Nothing Then tubingSystem = TryCast(treeNode.Parent.Tag, TubingSystem)
            If tubingSystem Is Nothing Then Exit Sub
        End If
        _comboIuGrid.BeginUpdate()
        ' Clears the previous data rows below the fixed header rows before refilling.
        _comboIuGrid.Rows.RemoveRange(_comboIuGrid.Rows.Fixed, (_comboIuGrid.Rows.Count - 1))
        Dim i As Integer = 0
        ' Rows follow the order of _iuList. Because the inner loop exits after a unit is matched,
        ' each unit is listed at most once even if it appears more than once in
        ' ForDesignIndoorUnits.
        For Each iu As IndoorUnit In _iuList
            For Each indoorUnit As IndoorUnit In _documentCopy.ForDesignIndoorUnits
                If iu.Equals(indoorUnit) Then
                    ' Exit For leaves only the inner loop, so the unit is skipped and the next
                    ' _iuList entry is tried. Units are also skipped when they have no master, or
                    ' when the document's AgeNumber is 0 but the master's is not.
                    If indoorUnit.Master(False) Is Nothing OrElse Not indoorUnit.Master(False).SystemDivisions.ContainsKey(tubingSystem.SystemDivisionKey) _
                        OrElse _document.AgeNumber = 0 AndAlso indoorUnit.Master(False).AgeNumber <> 0 Then
                        Exit For
                    End If
                    ' The DX coil check only filters units when SelectableDxRegion returns True;
                    ' otherwise every unit that passed the master checks is listed.
                    If Not SelectableDxRegion() OrElse indoorUnit.Master(False).IsAbleDxCoil(tubingSystem.DxIfType, _documentCopy.Properties.SecondRegion, False) Then
                        _comboIuGrid.Rows.Count += 1
                        i = _comboIuGrid.Rows.Count - 1
                        ' Column 0 user data keeps the zero-based _iuList index and column 1 shows
                        ' it one-based. For example, index 4 is displayed as 5.
                        _comboIuGrid.SetUserData(i, 0, _iuList.IndexOf(indoorUnit))
                        _comboIuGrid(i, 1) = _iuList.IndexOf(indoorUnit) + 1
                        If indoorUnit.Master(False) IsNot Nothing Then
                            _comboIuGrid(i, 2) = indoorUnit.Master(False).ModelName
                        End If
                        _comboIuGrid(i, 3) = indoorUnit.UnitName
                        Exit For
                    End If
                End If
            Next
        Next
        _comboIuGrid.EndUpdate()
    End Sub

    ''' <summary>
    ''' Pre-order walk that lists every expanded node's FullPath, a parent before its children. A
    ''' Nothing node yields an empty list.
    ''' </summary>
    Private Function GetExpandNodeList(ByVal node As TreeNode) As List(Of String)
        Dim list As New List(Of String)
        If node IsNot Nothing Then
            If node.IsExpanded Then list.Add(node.FullPath)
            For Each n As TreeNode In node.Nodes
                list.AddRange(GetExpandNodeList(n))
            Next
        End If
        Return list
    End Function

    ''' <summary>
    ''' Depth-first search that returns the first node whose FullPath matches, or Nothing if there
    ''' is none.
    ''' </summary>
    Private Function GetFullPathNode(ByVal nodes As TreeNodeCollection, ByVal fullPath As String) As TreeNode
        Dim result As TreeNode = Nothing
        For Each n As TreeNode In nodes
            If n.FullPath = fullPath Then
                result = n
                Exit For
            End If
            ' A failed recursive search leaves result as Nothing, so the loop continues with the
            ' next sibling.
            result = GetFullPathNode(n.Nodes, fullPath)
            If result IsNot Nothing Then Exit For
        Next
        Return result
    End Function

    ''' <summary>
    ''' The cell's text is converted only when IsNumeric accepts it. For example, "12.5" gives 12.5,
    ''' while "abc" or an empty cell gives 0.
    ''' </summary>
    Private Function GetValueDecimal(ByVal sheet As ExSheet, ByVal rowIndex As Integer, ByVal colIndex As Integer) As Decimal
        Dim result As Decimal = 0
        Dim temp As Object = sheet.GetValueByAddress(rowIndex, colIndex).ToString
        If temp IsNot Nothing AndAlso IsNumeric(temp) Then
            result = CDec(temp)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Keeps, in input order, the names of files that already exist in the output folder.
    ''' </summary>
    Private Function GetUpdateOutputDocumentList(ByVal outputFolderPath As String, ByVal fileNameList As List(Of String)) As List(Of String)
        Dim result As New List(Of String)
        For Each fileName As String In fileNameList
            If File.Exists(Path.Combine(outputFolderPath, fileName)) Then
                result.Add(fileName)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Keeps the names for which ReportManeger.IsFileWrite returns False.
    ''' </summary>
    Private Function GetDontWriteOutputDocumentList(ByVal outputFolderPath As String, ByVal fileNameList As List(Of String)) As List(Of String)
        Dim result As New List(Of String)
        For Each fileName As String In fileNameList
            If Not ReportManeger.IsFileWrite(Path.Combine(outputFolderPath, fileName)) Then result.Add(fileName)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Keeps the names that ReportManeger.IsFileAlreadyOpen reports as open.
    ''' </summary>
    Private Function GetUsingOutputDocumentList(ByVal outputFolderPath As String, ByVal fileNameList As List(Of String)) As List(Of String)
        Dim result As New List(Of String)
        For Each fileName As String In fileNameList
            If ReportManeger.IsFileAlreadyOpen(Path.Combine(outputFolderPath, fileName)) Then result.Add(fileName)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Copies the document's internal cooling DB, WB and RH and its heating DB onto the unit; the
    ''' heating WB and RH are left untouched. The equivalent ratio comes from the second entry of
    ''' FixedDatas.DefaultValues.
    ''' </summary>
    Private Sub SetDefaultAppConfigTemp(ByVal iu As IndoorUnit)
        Dim temperature As TemperatureBase = iu.Temperature
        temperature.DB.Cooling = _document.AppConfig.Internal.DB.Cooling
        temperature.WB.Cooling = _document.AppConfig.Internal.WB.Cooling
        temperature.RH.Cooling = _document.AppConfig.Internal.RH.Cooling
        temperature.DB.Heating = _document.AppConfig.Internal.DB.Heating
        iu.ForDesignEquivalentRatio = FixedDatas.DefaultValues(1).Value
    End Sub

    ''' <summary>
    ''' Looks only at top-level nodes and their direct children, checking each top-level node before
    ''' its children. Returns the first tubing system node with an equal SystemName, or Nothing.
    ''' </summary>
    Private Function SearchTreeNode(ByVal systemName As String) As TreeNode
        Dim returnTreeNode As TreeNode = Nothing
        For Each treeNode As TreeNode In _comboTree.Nodes
            Dim findTreeNode As Boolean = False
            Dim ts As TubingSystem = TryCast(treeNode.Tag, TubingSystem)
            If ts IsNot Nothing AndAlso ts.SystemName.Equals(systemName) Then
                returnTreeNode = treeNode
                Exit For
            Else
                If treeNode.Nodes IsNot Nothing Then
                    For Each treeNode2 As TreeNode In treeNode.Nodes
                        ts = TryCast(treeNode2.Tag, TubingSystem)
                        If ts IsNot Nothing AndAlso ts.SystemName.Equals(systemName) Then
                            returnTreeNode = treeNode2
                            findTreeNode = True
                            Exit For
                        End If
                    Next
                    If findTreeNode Then Exit For
                End If
            End If
        Next
        Return returnTreeNode
    End Function


    ''' <summary>
    ''' Reads the _iuList index that SetIndoorUnitList stored for the selection's top row. A
    ''' missing, non-integer or out-of-range value exits and leaves both buttons unchanged.
    ''' </summary>
    Private Sub SetUpDownEnabled(ByVal grid As C1FlexGrid)
        Dim obj As Object = grid.GetUserData(grid.Selection.TopRow, 0)
        If obj Is Nothing OrElse TypeOf obj IsNot Integer Then Exit Sub
        Dim index As Integer = CInt(obj)
        If index < 0 OrElse Not _iuList.Count > index Then Exit Sub
        Dim upEnabled As Boolean = True
        Dim downEnabled As Boolean = True
        Dim indoorUnit As IndoorUnit = _iuList(index)
        ' Both buttons are disabled only when the unit's system is marked Added and the saved
        ' document already holds that system containing this unit; in every other case both are
        ' enabled.
        If indoorUnit.TubingSystem IsNot Nothing AndAlso indoorUnit.TubingSystem.OperationMode = OperationModeKeys.Added Then
            Dim key As Integer = indoorUnit.TubingSystem.Key
            If _document.TubingSystems.Contains(key) AndAlso _document.TubingSystems(key).IndoorUnits.Contains(indoorUnit.Key) Then
                upEnabled = False : downEnabled = False
            End If
        End If
        _orderingUpButton.Enabled = upEnabled
        _orderingDownButton.Enabled = downEnabled
    End Sub

End Class
