' Runs a dialog that exports the project's tubing systems as CAD drawing files, one file for each
' system, view and page or floor. The constructor fills the system grid through LoadData and then
' wires the radio buttons, view check boxes and system selection so that each change rebuilds the
' filenames grid. That rebuild goes through the SetFileNamesRow overloads, which store the system,
' floor and view mode of every row as grid user data. PerformCadExport reads that user data back,
' builds every drawing page, asks once about files that would be overwritten, and only then writes
' the files, ticking each row's Done cell as it goes. SaveData stores the folder, filename prefix
' and format on the document so LoadData restores them the next time the dialog opens.
Imports MELRERO.Common
Imports C1.Win.C1FlexGrid
Public Class AutoCADExport
    Inherits DialogBaseBase
    ''' <summary>
    ''' Column indexes of the system list grid; the Description cell also carries the row's
    ''' TubingSystem as user data.
    ''' </summary>
    Private Enum Cols
        Description
        SystemType
    End Enum
    ''' <summary>
    ''' Column indexes of the filenames grid. Besides its text, Filenames holds the TubingSystem,
    ''' Floor holds the Floor or Nothing, and PageNo holds the grid row index the row was created
    ''' at. Done holds the ViewMode as an Integer, while its check box shows write progress.
    ''' </summary>
    Private Enum FilenamesCols
        Filenames
        System
        Floor
        PageNo
        Done
    End Enum
    ''' <summary>
    ''' Piping, Wiring and PipingAndWiring are exported through numbered per-page files. The three
    ''' schematic values are exported through drawing pages that can be split per floor.
    ''' </summary>
    Private Enum ViewMode
        Piping
        Wiring
        PipingAndWiring
        Shematic
        ShematicControlWire
        ShematicPowerWire
    End Enum

    ''' <summary>
    ''' Order matters here. Captions and grid setup come first, and the combo is filled before
    ''' LoadData selects a format. The selection, view and radio defaults are set last, so their
    ''' change events build the filenames grid from the loaded system list.
    ''' </summary>
    Public Sub New(ByVal root As IDialogArgs)
        MyBase.New(root)
        Me.InitializeComponent()
        initializeWindow(Me)
        Me.CenterToParent()
        Dim titleText As String = getString("D0044F0000")
        Me.Text = titleText
        ' The FlexGrid headings may not be resolved in the Form resource if the view is switched to Japanese
        ' after this control's resources were compiled.
        Me._step1FlexGrid.Cols(CInt(Cols.Description)).Caption = getString("D0044F0005")
        Me._step1FlexGrid.Cols(CInt(Cols.SystemType)).Caption = getString("D0044F0006")
        Me._filenamesFlexGrid.Cols(CInt(FilenamesCols.Filenames)).Caption = getString("D0044F0012")
        Me._filenamesFlexGrid.Cols(CInt(FilenamesCols.System)).Caption = getString("D0044F0013")
        Me._filenamesFlexGrid.Cols(CInt(FilenamesCols.Floor)).Caption = getString("D0044F0014")
        Me._filenamesFlexGrid.Cols(CInt(FilenamesCols.PageNo)).Caption = getString("D0044F0015")
        Me._filenamesFlexGrid.Cols(CInt(FilenamesCols.Done)).Caption = getString("D0044F0016")

        HighDpiInitialize.InitFlexGrid(Me._step1FlexGrid)
        HighDpiInitialize.InitFlexGrid(Me._filenamesFlexGrid)

        Me.InitializeComboBox()
        Me.InitializeCheckBox()
        ' Attached before LoadData, so LoadData's SelectedIndex assignment runs this handler and
        ' sets the DXF or DWG wording of the step label and export button.
        AddHandler Me._cadExportFileTypeComboBox.SelectedIndexChanged,
            AddressOf _cadExportFileTypeComboBox_SelectedIndexChanged
        Me.LoadData()
        ' The remaining handlers are attached only after LoadData, so filling the system grid does
        ' not trigger any filenames rebuild.
        AddHandler Me._systemRadioButton.CheckedChanged, AddressOf _systemRadioButton_CheckedChanged
        AddHandler Me._entireProjectRadioButton.CheckedChanged, AddressOf _systemRadioButton_CheckedChanged
        AddHandler Me._filenameTextBox.Validated, AddressOf _filenameTextBox_Validated
        AddHandler Me._step1FlexGrid.RowColChange, AddressOf _step1FlexGrid_RowColChange
        AddHandler Me._pipingCheckBox.CheckedChanged, AddressOf _systemRadioButton_CheckedChanged
        AddHandler Me._wiringCheckBox.CheckedChanged, AddressOf _systemRadioButton_CheckedChanged
        AddHandler Me._pipingAndWiringCheckBox.CheckedChanged, AddressOf _systemRadioButton_CheckedChanged
        AddHandler Me._schematicCheckBox.CheckedChanged, AddressOf _systemRadioButton_CheckedChanged
        AddHandler Me._schematicControlWireCheckBox.CheckedChanged, AddressOf _systemRadioButton_CheckedChanged
        AddHandler Me._schematicPowerWireCheckBox.CheckedChanged, AddressOf _systemRadioButton_CheckedChanged

        ' Selects the system grid row whose system Key matches the active system's Key. If no row
        ' matches, the grid's current row is left unchanged.
        If Not (Me._adoc.ActiveSystem Is Nothing) Then
            For row As Integer = Me._step1FlexGrid.Rows.Fixed To Me._step1FlexGrid.Rows.Count - 1
                Dim rowSystem As TubingSystem =
                    TryCast(Me._step1FlexGrid.GetUserData(row, CInt(Cols.Description)), TubingSystem)
                If Not (rowSystem Is Nothing) AndAlso rowSystem.Key = Me._adoc.ActiveSystem.Key Then
                    Me._step1FlexGrid.Row = row
                    Exit For
                End If
            Next
        Else
            Me._step1FlexGrid.Row = Me._step1FlexGrid.Rows.Fixed
        End If
        ' When these values change they raise CheckedChanged, which rebuilds the filenames grid.
        ' The radio assignment comes last, so it is the one that fills the grid with the selected
        ' system's rows for the piping view.
        Me._pipingCheckBox.Checked = True

        Me._systemRadioButton.Checked = True

        Me._messageLabel.Text = ""

        Me.debugButton.Visible = False
        Me.debugButton2.Visible = False

        ' The detail check box is shown only when the document's IsUseDxKitTCEU property is set.
        ' Its value is passed to schematic drawing pages and to the debug window.
        If root.ActiveDocument.Properties.IsUseDxKitTCEU Then
            Me._showDxDretailCheck.Visible = True
        Else
            Me._showDxDretailCheck.Visible = False
        End If

        ' Runs OptimizeManualWiring on every tubing system of the document, including those not
        ' listed in the grid, before any export page is built.
        For Each ts As TubingSystem In Me._adoc.TubingSystems
            ts.Drawing.OptimizeManualWiring()
        Next

    End Sub
    ''' <summary>
    ''' The item order must match the file-format enum, because SelectedIndex is cast straight to it
    ''' in LoadData, SaveData, GetFileName and PerformCadExport.
    ''' </summary>
    Private Sub InitializeComboBox()
        Me._cadExportFileTypeComboBox.Items.Clear()
        Me._cadExportFileTypeComboBox.Items.Add(getString("D0002F0013"))
        Me._cadExportFileTypeComboBox.Items.Add(getString("D0002F0014"))
    End Sub
    ''' <summary>
    ''' Both hide options start checked, so by default the legend and the model list are left out of
    ''' the exported drawings.
    ''' </summary>
    Private Sub InitializeCheckBox()

        Me._optionLabel.Visible = True
        Me._hideLegendCheckBox.Visible = True
        Me._hideModelListCheckBox.Visible = True

        Me._hideModelListCheckBox.Checked = True
        Me._hideLegendCheckBox.Checked = True

    End Sub
    ''' <summary>
    ''' On failure, DialogResult is reset to None so this click does not close a modal dialog. On
    ''' success, the completion message is shown.
    ''' </summary>
    Private Sub _exportButton_Click(sender As System.Object, e As System.EventArgs) Handles _exportButton.Click
        If Me.PerformCadExport = True Then
            MessageBox.Show(getString("D0002M0004"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.None
        End If

        Me._messageLabel.Text = ""
    End Sub
    ''' <summary>
    ''' Returns True only after every collected page has been written. It returns False when the
    ''' folder is missing, when the user cancels either prompt, or when any exception occurs, which
    ''' is shown in a message box. Pass one builds all pages into a path-keyed dictionary and
    ''' gathers the names of existing files. Pass two, after the overwrite prompt, writes and
    ''' disposes each page.
    ''' </summary>
    Private Function PerformCadExport() As Boolean
        Dim result As Boolean = False

        Dim saveFolder As String = Me._saveFolderTextBox.Text
        Try

            ' Checked before any page is built, so nothing is created when the folder does not
            ' exist.
            If (IO.Directory.Exists(saveFolder) = False) Then
                MessageBox.Show(getString("D0002M0000"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me._saveFolderTextBox.Focus()
                Me._saveFolderTextBox.SelectAll()
                Return result
            End If

            If (MessageBox.Show(getString("D0002M0001"),
                Application.ProductName,
                MessageBoxButtons.OKCancel,
                MessageBoxIcon.Information) <> System.Windows.Forms.DialogResult.OK) Then
                Return result
            End If

            Me._messageLabel.Text = getString("D0054M0000")
            Me._messageLabel.Visible = True
            Me._messageLabel.Refresh()

            Dim fileFormat As Belnedex.CadDrawing.CadPageData.FileFormats = Me._cadExportFileTypeComboBox.SelectedIndex
            ' Keyed by full output path, and only the first page mapped to a path is kept. pageNos
            ' maps the same path to the filenames grid row whose Done box is ticked later.
            Dim pages As New Dictionary(Of String, Belnedex.DrawingObjects.SdoPage)
            Dim pageNos As New Dictionary(Of String, Integer)
            Dim overwriteFiles As New System.Text.StringBuilder
            ' True until the first page of the current grid row has been handled, so the overwrite
            ' list starts a new line for each row. Example: row A with existing a1 and a2, then
            ' row B with existing b1, gives "a1、a2、", a line break, then "b1".
            Dim sepratorOthers As Boolean = False
            ' Running page number for schematic pages only, counting from 1 across all rows,
            ' passed to each CadDataExportDrawingPage.
            Dim currentPage As Integer = 1
            ' The CAD logo is switched off on the document properties for the export and is not
            ' switched back afterwards.
            Me._adoc.Properties.CadLogoVisible = False

            For sysRow As Integer = Me._filenamesFlexGrid.Rows.Fixed To Me._filenamesFlexGrid.Rows.Count - 1
                sepratorOthers = True

                ' Every filenames row carries its TubingSystem in the Filenames user data, set by
                ' SetFileNamesRow.
                Dim ts As TubingSystem = DirectCast(Me._filenamesFlexGrid.GetUserData(sysRow, CInt(FilenamesCols.Filenames)), TubingSystem)
                Dim fl As Floor = TryCast(Me._filenamesFlexGrid.GetUserData(sysRow, CInt(FilenamesCols.Floor)), Floor)
                ' The view mode is read back from the Integer stored in the Done column's user
                ' data, going through its string form.
                Dim mode As ViewMode = CType(ConvertValue.ToInt(CStr(Me._filenamesFlexGrid.GetUserData(sysRow, CInt(FilenamesCols.Done)))), ViewMode)

                If mode <> ViewMode.Shematic AndAlso
                   mode <> ViewMode.ShematicControlWire AndAlso
                   mode <> ViewMode.ShematicPowerWire Then

                    Dim exportPage As New CadDataExportPage(ts, "Arial")
                    Select Case mode
                        Case ViewMode.Piping
                            exportPage.ViewPiping = True
                            exportPage.ViewWiring = False
                        Case ViewMode.Wiring
                            exportPage.ViewPiping = False
                            exportPage.ViewWiring = True
                        Case ViewMode.PipingAndWiring
                            exportPage.ViewPiping = True
                            exportPage.ViewWiring = True
                        Case ViewMode.Shematic
                        Case ViewMode.ShematicControlWire
                        Case ViewMode.ShematicPowerWire
                    End Select

                    'add 20090210
                    If Me._hideLegendCheckBox.Visible = True AndAlso
                        Me._hideLegendCheckBox.Checked = False Then
                        ' The legend is shown only when its check box is visible and unchecked,
                        ' and is hidden in every other case. The model list below follows the same
                        ' rule. McaMocp values are shown only when that box is visible and
                        ' checked.
                        ts.HideCADLegend = False
                    Else
                        ts.HideCADLegend = True
                    End If

                    If Me._hideModelListCheckBox.Visible = True AndAlso
                        Me._hideModelListCheckBox.Checked = False Then
                        ts.HideCADModelList = False
                    Else
                        ts.HideCADModelList = True
                    End If

                    If Me._showMcaMocpCheckBox.Visible = True AndAlso
                       Me._showMcaMocpCheckBox.Checked = True Then
                        ts.ShowMcaMocp = True
                    Else
                        ts.ShowMcaMocp = False
                    End If

                    ts.FlexAirMultiDetails = False
                    'end add

                    Dim pageno As Integer = 1
                    ' pageno restarts at 1 for each row. With prefix Job, system Sys1 and piping
                    ' caption P, a two-page DXF export gives Job_Sys1_P_1.dxf and
                    ' Job_Sys1_P_2.dxf.
                    For Each page As Belnedex.DrawingObjects.SdoPage In exportPage.Pages

                        Dim filename As String = Me.GetFileName(ts, mode, Nothing, pageno)
                        Dim filepath As String = IO.Path.Combine(saveFolder, filename)

                        ' Existing files are only collected here; nothing is written until the
                        ' user accepts the overwrite prompt.
                        If IO.File.Exists(filepath) Then
                            If overwriteFiles.Length = 0 Then
                                overwriteFiles.Append(filename)
                            ElseIf sepratorOthers Then
                                overwriteFiles.Append("、").Append(Environment.NewLine).Append(filename)
                            Else
                                overwriteFiles.Append("、").Append(filename)
                            End If
                        End If
                        ' A path already present keeps its first page, and the later page is not
                        ' added.
                        If pages.ContainsKey(filepath) = False Then
                            pages.Add(filepath, page)
                            pageNos.Add(filepath, sysRow)
                        End If

                        pageno += 1
                        ' Cleared after the row's first page, so further names from the same row
                        ' stay on the same line of the prompt.
                        sepratorOthers = False
                    Next

                Else
                    ' Systems with a Single floor structure or no floors are exported without a
                    ' floor, which also drops the floor name from the file name.
                    If ts.FloorStructure = GlobalModule.FloorStructureKey.Single OrElse
                        ts.Floors.Count = 0 Then
                        fl = Nothing
                    End If
                    'update 20100316
                    If mode = ViewMode.ShematicPowerWire Then
                        If ts.FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso
                            ts.Floors.Any Then
                            For Each floorItem As Floor In ts.Floors
                                If Not ts.SeparateFloorManualPowerWiringFlag(floorItem.Key) Then
                                    AutoWiring.DrawPowerSupply(ts, False, floorItem.Key, False, Nothing)
                                    ts.Connection.RefreshPowerWireInOuts(floorItem.Key, Nothing, True)
                                End If
                            Next

                        Else
                            If Not (ts.SeparateFloorManualPowerWiringFlag) Then
                                AutoWiring.DrawPowerSupply(ts, False, ts.ActiveFloorKey, False, Nothing)
                                ts.Connection.RefreshPowerWireInOuts(ts.ActiveFloorKey, Nothing, True)
                            End If
                        End If
                    End If

                    ' Each page of a schematic row gets the row's file name, built with the floor
                    ' but without a page number.
                    Dim drawingPage As New CadDataExportDrawingPage(ts,
                                                                    currentPage,
                                                                    fl,
                                                                    Me._showDxDretailCheck.Checked,
                                                                    False)
                    Select Case mode
                        Case ViewMode.Shematic
                            drawingPage.ViewPiping = True
                            drawingPage.ViewControlWiring = False
                            drawingPage.ViewPowerWiring = False
                        Case ViewMode.ShematicControlWire
                            drawingPage.ViewPiping = False
                            drawingPage.ViewControlWiring = True
                            drawingPage.ViewPowerWiring = False
                        Case ViewMode.ShematicPowerWire
                            drawingPage.ViewPiping = False
                            drawingPage.ViewControlWiring = False
                            drawingPage.ViewPowerWiring = True
                        Case ViewMode.Piping
                        Case ViewMode.Wiring
                        Case ViewMode.PipingAndWiring
                    End Select

                    For Each page As Belnedex.DrawingObjects.SdoPage In drawingPage.Pages
                        Dim filename As String = Me.GetFileName(ts, mode, fl)
                        Dim filepath As String = IO.Path.Combine(saveFolder, filename)
                        If IO.File.Exists(filepath) Then
                            If overwriteFiles.Length = 0 Then
                                overwriteFiles.Append(filename)
                            ElseIf sepratorOthers Then
                                overwriteFiles.Append("、").Append(Environment.NewLine).Append(filename)
                            Else
                                overwriteFiles.Append("、").Append(filename)
                            End If
                        End If
                        If pages.ContainsKey(filepath) = False Then
                            pages.Add(filepath, page)
                            pageNos.Add(filepath, sysRow)
                        End If

                        sepratorOthers = False
                        currentPage += 1
                    Next
                End If
            Next
            ' If any files will be overwritten, check with user before continuing
            If overwriteFiles.Length <> 0 Then

                ' Cancelling here returns False before any file is written.
                If (MessageBox.Show(String.Concat(getString("D0054M0001"), Environment.NewLine, Environment.NewLine, overwriteFiles.ToString),
                    Application.ProductName,
                    MessageBoxButtons.OKCancel,
                    MessageBoxIcon.Exclamation) <> System.Windows.Forms.DialogResult.OK) Then
                    Return result
                End If
            End If
            ' All Done checks are cleared first, so the column shows only this run's progress.
            For row As Integer = Me._filenamesFlexGrid.Rows.Fixed To Me._filenamesFlexGrid.Rows.Count - 1
                Me._filenamesFlexGrid.SetCellCheck(row, CInt(FilenamesCols.Done), CheckEnum.Unchecked)
            Next
            Me._filenamesFlexGrid.Refresh()
            ' Grid row of the page being written. A row's Done box is ticked when the loop reaches
            ' a page from a different row, and the last row is ticked after the loop ends.
            Dim previousRow As Integer = -1
            Dim written As New HashSet(Of String)
            For Each page As String In pages.Keys

                Dim pg As Belnedex.DrawingObjects.SdoPage = pages(page)
                Dim pageno As Integer = pageNos(page)

                If previousRow < 0 Then
                    previousRow = pageno
                ElseIf previousRow <> pageno Then
                    Me._filenamesFlexGrid.SetCellCheck(previousRow, CInt(FilenamesCols.Done), CheckEnum.Checked)
                    Me._filenamesFlexGrid.Refresh()
                    previousRow = pageno
                End If

                Dim filename As String = IO.Path.GetFileNameWithoutExtension(page)

                Me._messageLabel.Text = String.Format(getString("D0054M0002"), filename)
                Me._messageLabel.Refresh()

                Dim cadData As New Belnedex.CadDrawing.CadPageData
                ' Recorded before writing. On failure the catch below then disposes only the pages
                ' not yet reached, while Finally disposes the current one.
                written.Add(page)
                Try
                    ' Images go into a folder beside the output file; for example
                    ' C:\out\Job_Sys1_Drawing.dxf uses C:\out\Job_Sys1_Drawing.Images.
                    Dim imagesPath As String = IO.Path.Combine(IO.Path.GetDirectoryName(page), IO.Path.GetFileNameWithoutExtension(page) & ".Images")
                    cadData.AddShapes(pg, imagesPath)
                    Dim allRect As Belnedex.DrawingObjects.SdoRectRegion = pg.Shapes.GetAllRangeRect
                    ' Centres the model view on the bounds of all shapes with a 5% margin; a 200
                    ' by 100 extent becomes a 210 by 105 view.
                    cadData.LayoutSelecter.ModelLayout.SetView(allRect.Center, allRect.Width * 1.05, allRect.Height * 1.05)
                    cadData.SaveFile(page, fileFormat, Belnedex.CadDrawing.CadPageData.FileVersions.R2000, True)
                Catch
                    ' Disposes every built page that has not been reached yet, then rethrows to
                    ' the outer handler, which shows the message and returns False.
                    For Each remaining As KeyValuePair(Of String, Belnedex.DrawingObjects.SdoPage) In pages
                        If Not written.Contains(remaining.Key) Then
                            remaining.Value.Dispose()
                        End If
                    Next
                    Throw
                Finally
                    cadData.Dispose()
                    pg.Dispose()
                End Try

            Next
            If previousRow >= 0 Then
                Me._filenamesFlexGrid.SetCellCheck(previousRow, CInt(FilenamesCols.Done), CheckEnum.Checked)
                Me._filenamesFlexGrid.Refresh()
            End If
            Me._messageLabel.Visible = False
            Me._messageLabel.Refresh()

            ' The folder, prefix and format are stored only after a fully successful export.
            Me.SaveData()

            result = True

        Catch ex As Exception
            ' Any failure, including folder access or page building, ends up here, so the caller
            ' only sees False.
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            Me._messageLabel.Visible = False
        End Try

        Return result
    End Function
    ''' <summary>
    ''' Lists each system accepted by IsSetTubingSystem under the schematic rule, refreshing its
    ''' information layer first. It then restores the saved folder, prefix and file format.
    ''' </summary>
    Private Sub LoadData()
        ' Drops all data rows, keeping only the fixed heading rows, before refilling.
        Me._step1FlexGrid.Rows.Count = Me._step1FlexGrid.Rows.Fixed
        Dim row As Integer = Me._step1FlexGrid.Rows.Fixed
        For Each ts As TubingSystem In Me._adoc.TubingSystems
            If IsSetTubingSystem(ts, True) Then
                ts.Drawing.RefreshInformationLayer(False, False)
                Me._step1FlexGrid.Rows.Add()
                Me._step1FlexGrid(row, CInt(Cols.Description)) = ts.Text
                'updated 20090205
                If ts.SystemDivision IsNot Nothing Then
                    Me._step1FlexGrid(row, CInt(Cols.SystemType)) = ts.SystemDivision.DivisionName
                End If
                Me._step1FlexGrid.SetUserData(row, CInt(Cols.Description), ts)
                row += 1
            End If
        Next

        Me._saveFolderTextBox.Text = Me._adoc.Properties.CadOutputFolderPath

        ' An empty stored prefix falls back to the document's subject name.
        If Me._adoc.Properties.CadFileNamePrefix.Length > 0 Then
            Me._filenameTextBox.Text = Me._adoc.Properties.CadFileNamePrefix
        Else
            Me._filenameTextBox.Text = Me._adoc.Properties.SubjectName
        End If

        Me._cadExportFileTypeComboBox.SelectedIndex = CInt(Me._adoc.AppConfig.CadDataExportFileFormat)

    End Sub

    ''' <summary>
    ''' Decides whether a system has anything to export, matching systems by their exact Text.
    ''' Ventilators and ERV qualify under the schematic rule when they have any units, and otherwise
    ''' only when at least one unit's GroupControl is not Follwer. Central Controls never qualifies.
    ''' Any other system needs outdoor units, or, when isLargePAC is set, an OutdoorUnit and an
    ''' OutdoorCount above zero.
    ''' </summary>
    Private Function IsSetTubingSystem(ts As TubingSystem, isSchematic As Boolean) As Boolean

        Dim flog As Boolean = False

        If ts.Text = "Ventilators" Then

            If isSchematic Then
                flog = ts.Ventilators.Any
            Else
                If ts.Ventilators.Any Then
                    flog = ts.Ventilators.Where(Function(item) item.GroupControl <> GlobalModule.GroupControlStats.Follwer).Any
                End If
            End If

        ElseIf ts.Text = "ERV" Then

            If isSchematic Then
                flog = ts.ERVKits.Any
            Else
                If ts.ERVKits.Any Then
                    flog = ts.ERVKits.Where(Function(item) item.GroupControl <> GlobalModule.GroupControlStats.Follwer).Any
                End If
            End If

        ElseIf ts.Text = "Central Controls" Then
            Return False

        Else
            If ts.isLargePAC = True Then
                flog = (ts.LargePACDetail.OutdoorUnit IsNot Nothing AndAlso ts.LargePACDetail.OutdoorCount > 0)
            Else
                flog = ts.OutdoorUnits.Count > 0
            End If

        End If

        Return flog
    End Function

    ''' <summary>
    ''' Writes back the values LoadData reads, so the next export starts with the same folder,
    ''' prefix and format.
    ''' </summary>
    Private Sub SaveData()

        Me._adoc.Properties.CadOutputFolderPath = Me._saveFolderTextBox.Text
        Me._adoc.Properties.CadFileNamePrefix = Me._filenameTextBox.Text
        Me._adoc.AppConfig.CadDataExportFileFormat = CType(Me._cadExportFileTypeComboBox.SelectedIndex, Belnedex.CadDrawing.CadPageData.FileFormats)

    End Sub
    ''' <summary>
    ''' Builds prefix_system[_floor]_view.ext for schematic views and prefix_system_view[_page].ext
    ''' for the others. Only schematic views use the floor, only the others use the page, and a page
    ''' number of 0 adds no suffix. Example: prefix Job, system Sys1, floor 2F, ShematicPowerWire,
    ''' DWG gives Job_Sys1_2F_DrawingPowerWire.dwg. It returns an empty string when the format is
    ''' neither Dwg nor Dxf.
    ''' </summary>
    Private Function GetFileName(ts As TubingSystem, mode As ViewMode, Optional targetFloor As Floor = Nothing, Optional pageNumber As Integer = 0) As String

        Dim tableName As String = ""
        ' Piping and wiring views take the check box captions, so their names follow the UI
        ' language, and PipingAndWiring joins both captions with no separator. Schematic views use
        ' fixed English words.
        Select Case mode
            Case ViewMode.Piping
                tableName = "_" & Me._pipingCheckBox.Text
            Case ViewMode.Wiring
                tableName = "_" & Me._wiringCheckBox.Text
            Case ViewMode.PipingAndWiring
                tableName = "_" & Me._pipingCheckBox.Text & Me._wiringCheckBox.Text
            Case ViewMode.Shematic
                tableName = "_" & "Drawing"
            Case ViewMode.ShematicControlWire
                tableName = "_" & "DrawingControlWire"
            Case ViewMode.ShematicPowerWire
                tableName = "_" & "DrawingPowerWire"
        End Select

        Dim fileFormat As Belnedex.CadDrawing.CadPageData.FileFormats = Me._cadExportFileTypeComboBox.SelectedIndex
        Dim filename As String = ""


        If mode = ViewMode.Shematic OrElse
           mode = ViewMode.ShematicControlWire OrElse
           mode = ViewMode.ShematicPowerWire Then

            If (fileFormat = Belnedex.CadDrawing.CadPageData.FileFormats.Dwg) Then
                filename = Me._filenameTextBox.Text & "_" & ts.Text &
                    (If(targetFloor IsNot Nothing, "_" & targetFloor.FloorName, "")) &
                    tableName & ".dwg"
            ElseIf (fileFormat = Belnedex.CadDrawing.CadPageData.FileFormats.Dxf) Then
                filename = Me._filenameTextBox.Text & "_" & ts.Text &
                    (If(targetFloor IsNot Nothing, "_" & targetFloor.FloorName, "")) &
                    tableName & ".dxf"
            End If
        Else
            'update 20090202
            If (fileFormat = Belnedex.CadDrawing.CadPageData.FileFormats.Dwg) Then
                filename = Me._filenameTextBox.Text & "_" & ts.Text &
                    (tableName) &
                    (If(pageNumber = 0, "", "_" & pageNumber.ToString)) &
                    ".dwg"
            ElseIf (fileFormat = Belnedex.CadDrawing.CadPageData.FileFormats.Dxf) Then
                filename = Me._filenameTextBox.Text & "_" & ts.Text &
                    (tableName) &
                    (If(pageNumber = 0, "", "_" & pageNumber.ToString)) &
                    ".dxf"
            End If
        End If

        Return filename
    End Function
    ''' <summary>
    ''' Appends filename rows for one system, one for each checked view that IsSetTubingSystem
    ''' accepts. row is ByRef, so callers looping over systems keep appending after the previous
    ''' system's rows.
    ''' </summary>
    Private Sub SetFileNamesRow(ByRef row As Integer, ts As TubingSystem)

        Dim viewModeLists As List(Of ViewMode) = GetCheckList()

        If ts.FloorStructure = GlobalModule.FloorStructureKey.Single OrElse
            ts.Floors.Count = 0 Then

            ' Floor-less systems
            Dim designSheet As Integer = 1
            For Each mode As ViewMode In viewModeLists

                ' Schematic views use the any-unit rule of IsSetTubingSystem; the other views use
                ' the non-follower rule.
                Dim roleOver As Boolean = False
                If mode = ViewMode.Shematic Then
                    roleOver = True
                ElseIf mode = ViewMode.ShematicControlWire Then
                    roleOver = True
                ElseIf mode = ViewMode.ShematicPowerWire Then
                    roleOver = True
                End If

                If IsSetTubingSystem(ts, roleOver) Then

                    Me._filenamesFlexGrid.Rows.Add()

                    ' The row index is also passed as the page count, so the PageNo column shows
                    ' the grid row.
                    SetFileNamesRow(row, ts, Nothing, mode, row)

                    designSheet += 1
                    row += 1

                End If

            Next mode

        Else
            ' Systems that have floors
            Dim designSheet As Integer = 1
            For Each mode As ViewMode In viewModeLists

                Dim roleOver As Boolean = False
                If mode = ViewMode.Shematic Then
                    roleOver = True
                ElseIf mode = ViewMode.ShematicControlWire Then
                    roleOver = True
                ElseIf mode = ViewMode.ShematicPowerWire Then
                    roleOver = True
                End If

                If IsSetTubingSystem(ts, roleOver) Then

                    ' Only schematic views are split per floor; the other views get a single row
                    ' for the whole system.
                    If mode = ViewMode.Shematic OrElse
                       mode = ViewMode.ShematicControlWire OrElse
                       mode = ViewMode.ShematicPowerWire Then
                        ' Include rows for each floor of the system
                        ' Arrange the floors into a sorted list in order of increasing elevation,
                        ' then add the rows from the highest floor down.
                        Dim elevationSortFloorList As New SortedList(Of Decimal, Floor)
                        ' SortedList.Add throws on a duplicate key, so the floors of one system
                        ' must have distinct elevations here. Elevations 0, 3.5 and 7 yield rows
                        ' for 7, then 3.5, then 0.
                        For Each floorItem As Floor In ts.Floors
                            elevationSortFloorList.Add(floorItem.Elevation, floorItem)
                        Next

                        For Each floorElevationPair In elevationSortFloorList.Reverse
                            Me._filenamesFlexGrid.Rows.Add()
                            SetFileNamesRow(row, ts, floorElevationPair.Value, mode, row)

                            designSheet += 1
                            row += 1
                        Next
                    Else
                        Me._filenamesFlexGrid.Rows.Add()
                        SetFileNamesRow(row, ts, Nothing, mode, row)

                        designSheet += 1
                        row += 1
                    End If

                End If

            Next mode


        End If

    End Sub
    ''' <summary>
    ''' Fills one filenames grid row; the displayed name carries no page number. The user data set
    ''' here is what PerformCadExport and _filenameTextBox_Validated read back.
    ''' </summary>
    Private Sub SetFileNamesRow(row As Integer, ts As TubingSystem, targetFloor As Floor, mode As ViewMode, pageCount As Integer)

        Me._filenamesFlexGrid(row, CInt(FilenamesCols.Filenames)) = GetFileName(ts, mode, targetFloor)
        Me._filenamesFlexGrid(row, CInt(FilenamesCols.System)) = ts.Text
        Me._filenamesFlexGrid(row, CInt(FilenamesCols.Floor)) = If(targetFloor IsNot Nothing, targetFloor.FloorName, "")
        Me._filenamesFlexGrid(row, CInt(FilenamesCols.PageNo)) = pageCount
        Me._filenamesFlexGrid.SetCellCheck(row, CInt(FilenamesCols.Done), CheckEnum.Unchecked)
        Me._filenamesFlexGrid.SetUserData(row, CInt(FilenamesCols.Filenames), ts)
        Me._filenamesFlexGrid.SetUserData(row, CInt(FilenamesCols.Floor), targetFloor)
        Me._filenamesFlexGrid.SetUserData(row, CInt(FilenamesCols.PageNo), pageCount)
        ' Stored as an Integer; readers convert it back through its string form.
        Me._filenamesFlexGrid.SetUserData(row, CInt(FilenamesCols.Done), CInt(mode))

    End Sub
    ''' <summary>
    ''' The result follows the check box order: piping, wiring, both, then the three schematic
    ''' views. This order sets the row order within each system.
    ''' </summary>
    Private Function GetCheckList() As List(Of ViewMode)
        Dim result As New List(Of ViewMode)

        If Me._pipingCheckBox.Checked = True Then
            result.Add(ViewMode.Piping)
        End If

        If Me._wiringCheckBox.Checked = True Then
            result.Add(ViewMode.Wiring)
        End If

        If Me._pipingAndWiringCheckBox.Checked = True Then
            result.Add(ViewMode.PipingAndWiring)
        End If

        If Me._schematicCheckBox.Checked = True Then
            result.Add(ViewMode.Shematic)
        End If
        If Me._schematicControlWireCheckBox.Checked = True Then
            result.Add(ViewMode.ShematicControlWire)
        End If
        If Me._schematicPowerWireCheckBox.Checked = True Then
            result.Add(ViewMode.ShematicPowerWire)
        End If

        Return result
    End Function
    ''' <summary>
    ''' Shared CheckedChanged handler for both radio buttons and all six view check boxes. It clears
    ''' and rebuilds the filenames grid, then enables export only if at least one data row exists.
    ''' </summary>
    Private Sub _systemRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs)
        Me._filenamesFlexGrid.Rows.Count = Me._filenamesFlexGrid.Rows.Fixed
        Dim row As Integer = Me._filenamesFlexGrid.Rows.Fixed
        If Me._systemRadioButton.Checked = True Then
            If Me._step1FlexGrid.Row > 0 Then
                Dim ts As TubingSystem =
                    TryCast(Me._step1FlexGrid.GetUserData(Me._step1FlexGrid.Row, CInt(Cols.Description)), TubingSystem)
                If ts IsNot Nothing Then
                    ' The system-level filter looks only at the plain schematic box;
                    ' SetFileNamesRow filters again for each view.
                    If Me.IsSetTubingSystem(ts, Me._schematicCheckBox.Checked) Then
                        SetFileNamesRow(row, ts)
                    End If
                End If
            End If
            ' this branch is activated with _entireProjectRadioButton checked
        ElseIf Me._entireProjectRadioButton.Checked Then
            For Each ts As TubingSystem In Me._adoc.TubingSystems
                If Me.IsSetTubingSystem(ts, Me._schematicCheckBox.Checked) Then
                    SetFileNamesRow(row, ts)
                End If
            Next
        End If
        Me._exportButton.Enabled = (Me._filenamesFlexGrid.Rows.Count > Me._filenamesFlexGrid.Rows.Fixed)
    End Sub
    ''' <summary>
    ''' Regenerates every row's file name from the current prefix and format, leaving the other
    ''' columns untouched. It is also called when the format changes, so the extensions follow.
    ''' </summary>
    Private Sub _filenameTextBox_Validated(sender As Object, e As System.EventArgs)
        For sysRow As Integer = Me._filenamesFlexGrid.Rows.Fixed To Me._filenamesFlexGrid.Rows.Count - 1
            Dim ts As TubingSystem = TryCast(Me._filenamesFlexGrid.GetUserData(sysRow, CInt(FilenamesCols.Filenames)), TubingSystem)

            Dim mode As ViewMode = CType(ConvertValue.ToInt((Me._filenamesFlexGrid.GetUserData(sysRow, CInt(FilenamesCols.Done)).ToString)), ViewMode)
            Dim fl As Floor = TryCast(Me._filenamesFlexGrid.GetUserData(sysRow, CInt(FilenamesCols.Floor)), Floor)
            Dim pageNo As Integer = ConvertValue.ToInt((Me._filenamesFlexGrid.GetUserData(sysRow, CInt(FilenamesCols.PageNo)).ToString))
            If Not ts Is Nothing Then
                Me._filenamesFlexGrid(sysRow, CInt(FilenamesCols.Filenames)) = GetFileName(ts, mode, fl)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Opens at the current folder and writes the choice back only on OK; the dialog is disposed
    ''' after use.
    ''' </summary>
    Private Sub _browseButton_Click(sender As System.Object, e As System.EventArgs) Handles _browseButton.Click
        Dim dlg As New FolderBrowserDialog
        dlg.Description = getString("D0053F0025")
        dlg.SelectedPath = Me._saveFolderTextBox.Text
        dlg.ShowNewFolderButton = True
        Dim browseResult As DialogResult = dlg.ShowDialog(Me)
        If browseResult = System.Windows.Forms.DialogResult.OK Then
            Me._saveFolderTextBox.Text = dlg.SelectedPath
        End If
        dlg.Dispose()
    End Sub
    ''' <summary>
    ''' Rebuilds the filenames grid for the newly selected system, but only in per-system mode; in
    ''' whole-project mode a selection change is ignored.
    ''' </summary>
    Private Sub _step1FlexGrid_RowColChange(sender As Object, e As System.EventArgs)
        If Me._systemRadioButton.Checked = True Then
            Me._filenamesFlexGrid.Rows.Count = Me._filenamesFlexGrid.Rows.Fixed
            Dim row As Integer = Me._filenamesFlexGrid.Rows.Count

            If Me._step1FlexGrid.Row > 0 Then
                Dim ts As TubingSystem = TryCast(Me._step1FlexGrid.GetUserData(Me._step1FlexGrid.Row, CInt(Cols.Description)), TubingSystem)
                If Not ts Is Nothing Then
                    If Me.IsSetTubingSystem(ts, Me._schematicCheckBox.Checked) Then
                        SetFileNamesRow(row, ts)
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub _closeButton_Click(sender As System.Object, e As System.EventArgs) Handles _closeButton.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Hidden debugging aid that opens one debug export window for each distinct system in the
    ''' filenames grid, using the schematic check boxes. When the power-wire box is checked, it
    ''' first regenerates automatic power wiring the same way the export does. Settings are saved
    ''' afterwards even when an error was shown.
    ''' </summary>
    Private Sub debugButton_Click(sender As System.Object, e As System.EventArgs) Handles debugButton.Click
        Me._adoc.Properties.CadLogoVisible = False
        Try
            Dim tslist As New List(Of TubingSystem)
            For sysRow As Integer = Me._filenamesFlexGrid.Rows.Fixed To Me._filenamesFlexGrid.Rows.Count - 1
                Dim ts As TubingSystem = DirectCast(Me._filenamesFlexGrid.GetUserData(sysRow, CInt(FilenamesCols.Filenames)), TubingSystem)
                If tslist.Contains(ts) = False Then
                    'update 20080709
                    Dim gSchematic As Boolean = If(Me._schematicCheckBox.Checked = True, True, False)
                    Dim gContorolWire As Boolean = If(Me._schematicControlWireCheckBox.Checked = True, True, False)
                    Dim gPowerWire As Boolean = If(Me._schematicPowerWireCheckBox.Checked = True, True, False)
                    'end update 

                    'update 20100316
                    If gPowerWire = True Then
                        If ts.FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso
                            ts.Floors.Any Then
                            For Each floorItem As Floor In ts.Floors
                                If Not ts.SeparateFloorManualPowerWiringFlag(floorItem.Key) Then
                                    AutoWiring.DrawPowerSupply(ts, False, floorItem.Key, False, Nothing)
                                    ts.Connection.RefreshPowerWireInOuts(floorItem.Key, Nothing, True)
                                End If
                            Next

                        Else
                            If Not (ts.SeparateFloorManualPowerWiringFlag) Then
                                AutoWiring.DrawPowerSupply(ts, False, ts.ActiveFloorKey, False, Nothing)
                                ts.Connection.RefreshPowerWireInOuts(ts.ActiveFloorKey, Nothing, True)
                            End If
                        End If
                    End If

                    Dim ddw As New DebugCadDataExportWindow(Me, ts, gSchematic, gContorolWire, gPowerWire, Me._showDxDretailCheck.Checked, False)
                    ddw.isSchematic = True
                    ddw.Show(Me)
                    tslist.Add(ts)
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Me.SaveData()
    End Sub
    ''' <summary>
    ''' Hidden debugging aid for the non-schematic views. It applies the same legend, model list and
    ''' McaMocp rules as the export, then opens one window for each distinct system.
    ''' </summary>
    Private Sub debugButton2_Click(sender As System.Object, e As System.EventArgs) Handles debugButton2.Click
        Me._adoc.Properties.CadLogoVisible = False
        Try
            Dim tslist As New List(Of TubingSystem)
            For sysRow As Integer = Me._filenamesFlexGrid.Rows.Fixed To Me._filenamesFlexGrid.Rows.Count - 1
                Dim ts As TubingSystem = DirectCast(Me._filenamesFlexGrid.GetUserData(sysRow, CInt(FilenamesCols.Filenames)), TubingSystem)
                If tslist.Contains(ts) = False Then
                    'add 20090210
                    If Me._hideLegendCheckBox.Visible = True AndAlso
                        Me._hideLegendCheckBox.Checked = False Then
                        ts.HideCADLegend = False
                    Else
                        ts.HideCADLegend = True
                    End If

                    If Me._hideModelListCheckBox.Visible = True AndAlso
                        Me._hideModelListCheckBox.Checked = False Then
                        ts.HideCADModelList = False
                    Else
                        ts.HideCADModelList = True
                    End If

                    If Me._showMcaMocpCheckBox.Visible = True AndAlso
                       Me._showMcaMocpCheckBox.Checked = True Then
                        ts.ShowMcaMocp = True
                    Else
                        ts.ShowMcaMocp = False
                    End If

                    ts.FlexAirMultiDetails = False
                    'end add

                    Dim gPiping As Boolean = If(Me._pipingAndWiringCheckBox.Checked = True OrElse Me._pipingCheckBox.Checked = True, True, False)
                    ' Piping is on when Piping or PipingAndWiring is checked, and wiring is on
                    ' when Wiring or PipingAndWiring is checked. The power-wire flag copies the
                    ' wiring flag.
                    Dim gWiring As Boolean = If(Me._pipingAndWiringCheckBox.Checked = True OrElse Me._wiringCheckBox.Checked = True, True, False)
                    Dim gPW As Boolean = gWiring
                    Dim Ddw As New DebugCadDataExportWindow(Me, ts, gPiping, gWiring, gPW, False, False)
                    Ddw.Show(Me)
                    tslist.Add(ts)
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        Me.SaveData()
    End Sub
    ''' <summary>
    ''' Refreshes the file names first so the extensions match the new format. It then reloads the
    ''' label and button captions from the resource keys kept in their Tag and swaps DXF for DWG
    ''' when DWG is chosen. The swap applies only if those captions contain the text DXF.
    ''' </summary>
    Private Sub _cadExportFileTypeComboBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs)
        Me._filenameTextBox_Validated(sender, e)

        Dim exportFileType As Belnedex.CadDrawing.CadPageData.FileFormats = Me._cadExportFileTypeComboBox.SelectedIndex

        Me._step3Label.Text = getString(Me._step3Label.Tag.ToString)
        Me._exportButton.Text = getString(Me._exportButton.Tag.ToString)
        If (exportFileType = Belnedex.CadDrawing.CadPageData.FileFormats.Dwg) Then
            Me._step3Label.Text = Me._step3Label.Text.Replace("DXF", "DWG")
            Me._exportButton.Text = Me._exportButton.Text.Replace("DXF", "DWG")
        End If

        ' The _taSelect label and combo are hidden for either format.
        Me._taSelectLabel.Visible = False
        Me._taSelectCombo.Visible = False

    End Sub
    ''' <summary>
    ''' Handles Click, which follows the check box's state change and the grid rebuild that already
    ''' set the export button. It leaves export disabled when no view is checked at all, and
    ''' otherwise enables it only if the grid has data rows.
    ''' </summary>
    Private Sub CheckBoxInStepTwo_Click(sender As Object, e As EventArgs) Handles _pipingCheckBox.Click, _wiringCheckBox.Click,
        _pipingAndWiringCheckBox.Click, _schematicCheckBox.Click, _hideLegendCheckBox.Click, _hideModelListCheckBox.Click,
        _schematicControlWireCheckBox.Click, _schematicPowerWireCheckBox.Click
        Dim chk As Boolean = False
        If Me._pipingCheckBox.Checked = True OrElse
            Me._wiringCheckBox.Checked = True OrElse
            Me._pipingAndWiringCheckBox.Checked = True OrElse
            Me._schematicCheckBox.Checked = True OrElse
            Me._schematicControlWireCheckBox.Checked = True OrElse
            Me._schematicPowerWireCheckBox.Checked = True Then

            chk = True

        End If

        If chk = True Then
            Me._exportButton.Enabled = (Me._filenamesFlexGrid.Rows.Count > Me._filenamesFlexGrid.Rows.Fixed)
        Else
            Me._exportButton.Enabled = False
        End If

    End Sub
    Private Sub ConvertUseApplicationCADFile(filePath As String)

    End Sub
End Class
