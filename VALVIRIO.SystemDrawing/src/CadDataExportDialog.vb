' Lets the user pick tubing systems of the active document, a target folder and a DWG or DXF
' format, and writes one CAD file per drawing page of each checked system. The constructor fills
' the format combo, restores the saved folder and format, then lists the systems; each list item's
' Tag carries its TubingSystem. The combo's index is cast straight to CadPageData.FileFormats
' wherever the format is needed. Export first gathers every target path and page, asks once about
' existing files, then writes the pages and, only on success, saves the folder and format back to
' AppConfig.
Imports Belnedex.CadDrawing
Imports Belnedex.CadDrawing.CadTools.Shared
Imports System.IO
Imports VALVIRIO.SystemDrawing.Model

Friend Class CadDataExportDialog
    Inherits DialogBase


    Private _cadExportFileTypes As CadPageData.FileFormats() =
        New CadPageData.FileFormats() {CadPageData.FileFormats.Dwg, CadPageData.FileFormats.Dxf}

#Region "ctor"
    Public Sub New(root As Root)
        MyBase.New(root)

        InitializeComponent()
        InitializeForm()
        ' Items are added before SelectedIndex is set below, so the restored index has an item to
        ' point at.
        InitializeComboBox()

        StartPosition = FormStartPosition.CenterScreen
        Size = _root.AppConfig.GetFormSize(Me)
        Location = _root.AppConfig.GetFormLocation(Me)
        _root.AppConfig.SetFormPosInScreen(Me)

        _exportFolderTextBox.Text = _root.AppConfig.CadExportFolderPath
        ' The saved format's integer value serves as the combo index, and GetExportFileName and
        ' PerformCadExport cast the index back to FileFormats, so the combo items must stay in the
        ' same order as those enum values.
        _cadExportFileTypeComboBox.SelectedIndex = CInt(_root.AppConfig.CadDataExportFileFormat)

        ' The index must be set before this call, since GetExportFileName reads it to build each
        ' row's file name.
        ReadExportItems()
        SetExportButtonEnabled()

        ' Handlers are attached only after the initial selection and list exist, so setting
        ' SelectedIndex above does not trigger RefreshListView; FormClosed detaches these same two
        ' handlers.
        AddHandler _cadDataExportListView.ItemChecked, AddressOf _cadDataExportListView_ItemChecked
        AddHandler _cadExportFileTypeComboBox.SelectedIndexChanged, AddressOf _cadExportFileTypeComboBox_SelectedIndexChanged


        ' PerformDebug runs only from this button, which is hidden and disabled here.
        _debugButton.Visible = False
        _debugButton.Enabled = False

        HighDpiInitialize.InitListView(_cadDataExportListView)

        _messageLabel.Visible = False
		
        initializeWindow(me)

        'ウィンドウのタイトル
        Dim titleText As String = Me.getString("D0002F0000")
        Me.Text = titleText
        Me._cadDataExportListView.Columns(0).Text = Me.getString("D0002F0002")
        Me._cadDataExportListView.Columns(1).Text = Me.getString("D0002F0003")
		
    End Sub
#End Region

#Region "Method"
    ''' <summary>
    ''' Rebuilds the list with one checked row per tubing system: column 0 holds the system name,
    ''' column 1 the file-name pattern for the current format, and Tag the TubingSystem that later
    ''' steps cast back. With no systems the list stays empty and SetExportButtonEnabled leaves
    ''' Export disabled.
    ''' </summary>
    Private Sub ReadExportItems()
        _cadDataExportListView.Items.Clear()
        For Each ts As TubingSystem In _root.ActiveDocument.TubingSystems
            Dim lvi As ListViewItem = _cadDataExportListView.Items.Add(ts.SystemName)
            lvi.SubItems.Add(TextTools.GetValidateFileName(GetExportFileName(ts)))
            lvi.Checked = True
            lvi.Tag = ts
        Next
    End Sub


    ''' <summary>
    ''' Rewrites only the file-name column after a format change; check states and Tags are kept.
    ''' </summary>
    Private Sub RefreshListView()

        For Each item As ListViewItem In _cadDataExportListView.Items
            item.SubItems.Item(1).Text = TextTools.GetValidateFileName(GetExportFileName(DirectCast(item.Tag, TubingSystem)))
        Next
    End Sub


    ''' <summary>
    ''' Item order fixes the index values, since index 0 and 1 are cast to FileFormats elsewhere.
    ''' </summary>
    Private Sub InitializeComboBox()

        _cadExportFileTypeComboBox.Items.Clear()
        _cadExportFileTypeComboBox.Items.Add(getString("D0002F0013"))
        _cadExportFileTypeComboBox.Items.Add(getString("D0002F0014"))
    End Sub

    ''' <summary>
    ''' Returns True only when every selected page was written; a missing folder, either declined
    ''' prompt or any exception gives False. Nothing is written until all target paths are known and
    ''' the overwrite prompt is accepted.
    ''' </summary>
    Private Function PerformCadExport() As Boolean
        Dim success As Boolean = False
        Dim exportFolderPath As String = _exportFolderTextBox.Text
        Try
            ' The folder is checked as typed, so an invalid path is focused and selected for
            ' editing.
            If Not Directory.Exists(exportFolderPath) Then
                MessageBox.Show(getString("D0002M0000"),
                    Application.ProductName,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation)
                _exportFolderTextBox.Focus()
                _exportFolderTextBox.SelectAll()
                Return success
            End If

            If MessageBox.Show(getString("D0002M0001"),
                Application.ProductName,
                MessageBoxButtons.OKCancel, MessageBoxIcon.Information) <> DialogResult.OK Then Return success

            ' Refresh repaints the label at once, since the export runs on the UI thread without
            ' yielding.
            _messageLabel.Text = getString("D0054M0000")
            _messageLabel.Visible = True
            _messageLabel.Refresh()
            Dim cadDataFileFormat As Belnedex.CadDrawing.CadPageData.FileFormats = CType(_cadExportFileTypeComboBox.SelectedIndex, Belnedex.CadDrawing.CadPageData.FileFormats)
            Dim cadFilePage As New Dictionary(Of String, Belnedex.DrawingObjects.SdoPage)
            Dim existsMessage As New System.Text.StringBuilder
            Dim firstOutput As Boolean = False
            For Each item As ListViewItem In _cadDataExportListView.Items
                If item.Checked Then
                    firstOutput = True
                    Dim ts As TubingSystem = CType(item.Tag, TubingSystem)
                    Dim ep As New CadDataExportPage(ts, "Arial")
                    Dim cnt As Integer = 1
                    For Each page As Belnedex.DrawingObjects.SdoPage In ep.Pages
                        ' Pages are numbered from 1 per system, with the extension taken from
                        ' column 1 of the row: system "A" with three pages in DXF gives
                        ' A_1Page.dxf, A_2Page.dxf and A_3Page.dxf.
                        Dim cadFileName As String = TextTools.GetValidateFileName(ts.SystemName & "_" & cnt.ToString & "Page" & Path.GetExtension(item.SubItems.Item(1).Text))
                        Dim cadFilePath As String = System.IO.Path.Combine(exportFolderPath, cadFileName)
                        ' Existing files are listed, not skipped: the first name is written as is,
                        ' later ones after "、", with a line break before a system's first page
                        ' when that file exists, so each such system starts a new line.
                        If System.IO.File.Exists(cadFilePath) Then
                            If existsMessage.Length = 0 Then
                                existsMessage.Append(cadFileName)
                            Else
                                If firstOutput Then
                                    existsMessage.Append("、").Append(System.Environment.NewLine).Append(cadFileName)
                                Else
                                    existsMessage.Append("、").Append(cadFileName)
                                End If
                            End If
                        End If
                        ' Paths and pages are only collected here; a path repeated because two
                        ' systems produce the same name makes Add throw, and the Catch reports it
                        ' before any file is written.
                        cadFilePage.Add(cadFilePath, page)
                        cnt += 1
                        firstOutput = False
                    Next
                End If
            Next

            ' One prompt covers all existing files; declining returns False with nothing written.
            If existsMessage.Length > 0 Then
                If MessageBox.Show(getString("D0054M0001") & System.Environment.NewLine & System.Environment.NewLine & existsMessage.ToString,
                Application.ProductName,
                MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) <> DialogResult.OK Then
                    Return success
                End If
            End If

            For Each filePath As String In cadFilePage.Keys
                Dim name As String = System.IO.Path.GetFileNameWithoutExtension(filePath)
                _messageLabel.Text = String.Format(getString("D0054M0002"), name)
                _messageLabel.Refresh()

                Dim page As Belnedex.DrawingObjects.SdoPage = cadFilePage(filePath)
                ' Each page gets its own CadPageData, disposed in the Finally even if saving
                ' throws; an exception still ends the whole loop, and pages saved before it stay
                ' on disk.
                Dim cadData As New CadPageData
                Try

                ' Images go to a folder beside the file and named after it: out\A_1Page.dxf uses
                ' out\A_1Page.Images.
                Dim dir As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(filePath), System.IO.Path.GetFileNameWithoutExtension(filePath) & ".Images")
                cadData.AddShapes(page, dir)

                'Dxf出力時は壁の図面右下にオフセットが入っておいたので、範囲を想定して手動でセンターを移動
                Dim rect As Belnedex.DrawingObjects.SdoRectRegion = page.Shapes.GetAllRangeRect
                ' The view is centered on the bounding rectangle of all shapes with a 5% margin: a
                ' 200 by 100 range gives a 210 by 105 view.
                cadData.LayoutSelecter.ModelLayout.SetView(rect.Center, rect.Width * 1.05, rect.Height * 1.05)

                ' The format comes from the combo index while the name's extension came from the
                ' list column; RefreshListView keeps the two in step.
                cadData.SaveFile(filePath, cadDataFileFormat,
                                 CadPageData.FileVersions.Sxf_MM_R24,
                                 True)
                Finally
                    cadData.Dispose()
                End Try
            Next

            _messageLabel.Visible = False
            _messageLabel.Refresh()
            ' Folder and format are saved only after all pages are written, so a failed or
            ' cancelled run leaves the saved settings unchanged.
            _root.AppConfig.CadExportFolderPath = exportFolderPath
            _root.AppConfig.CadDataExportFileFormat = CType(_cadExportFileTypeComboBox.SelectedIndex, CadPageData.FileFormats)
            success = True
        Catch ex As Exception
            MessageBox.Show(ex.Message,
            Application.ProductName,
            MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            ' Runs on every exit, including the early Returns, so the progress label never stays
            ' visible.
            _messageLabel.Visible = False
        End Try

        Return success
    End Function

    ''' <summary>
    ''' Opens one owned, non-modal DebugCadDataExportWindow per checked system; returns False if
    ''' creating or showing one throws.
    ''' </summary>
    Private Function PerformDebug() As Boolean
        Dim success As Boolean = False
        Try
            For Each item As ListViewItem In _cadDataExportListView.Items
                If item.Checked Then

                    Dim exportTs As TubingSystem = CType(item.Tag, Model.TubingSystem)

                    Dim dbgForm As New DebugCadDataExportWindow(Me, exportTs, True, True, True, False, False)
                    dbgForm.Show(Me)
                End If
            Next
            success = True
        Catch ex As Exception
            MessageBox.Show(ex.Message,
            Application.ProductName,
            MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Returns a display pattern such as "A_*Page.dwg", where the asterisk stands for the page
    ''' number used at export; an index matching neither format, such as -1, gives an empty string.
    ''' </summary>
    Private Function GetExportFileName(ts As TubingSystem) As String
        Dim formats As CadPageData.FileFormats = CType(_cadExportFileTypeComboBox.SelectedIndex, CadPageData.FileFormats)
        Dim fileName As String = ""
        If formats = CadPageData.FileFormats.Dwg Then
            fileName = ts.SystemName + "_*Page.dwg"
        ElseIf formats = CadPageData.FileFormats.Dxf Then
            fileName = ts.SystemName + "_*Page.dxf"
        End If
        Return fileName
    End Function


    ''' <summary>
    ''' Export is enabled while at least one row is checked.
    ''' </summary>
    Private Sub SetExportButtonEnabled()
        Dim enabled As Boolean = False
        For Each item As ListViewItem In _cadDataExportListView.Items
            If item.Checked Then
                enabled = True
            End If
        Next
        _exportButton.Enabled = enabled
    End Sub
#End Region

#Region "EventHanlder"
    Private Sub exportLocationRefButton_Click(sender As Object, e As EventArgs) Handles _exportLocationRefButton.Click
        Using folderDialog As New FolderBrowserDialog()
            ' The browser starts at the current folder text, and the text changes only on OK.
            folderDialog.SelectedPath = _exportFolderTextBox.Text
            folderDialog.Description = getString("D0002F0005")
            If folderDialog.ShowDialog() = DialogResult.OK Then
                _exportFolderTextBox.Text = folderDialog.SelectedPath
            End If
        End Using
    End Sub

    Private Sub exportButton_Click(sender As Object, e As EventArgs) Handles _exportButton.Click
        If PerformCadExport() Then
            MessageBox.Show(getString("D0002M0004"),
                Application.ProductName,
                MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' Resetting DialogResult to None keeps the dialog open after a failed or cancelled
            ' export so the user can adjust and retry.
            Me.DialogResult = System.Windows.Forms.DialogResult.None
        End If
    End Sub

    ''' <summary>
    ''' Detaches the two handlers attached with AddHandler in the constructor.
    ''' </summary>
    Private Sub DXFExportDialog_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler _cadDataExportListView.ItemChecked, AddressOf _cadDataExportListView_ItemChecked
        RemoveHandler _cadExportFileTypeComboBox.SelectedIndexChanged, AddressOf _cadExportFileTypeComboBox_SelectedIndexChanged
    End Sub

    Private Sub _cadDataExportListView_ItemChecked(sender As Object, e As ItemCheckedEventArgs)
        SetExportButtonEnabled()
    End Sub

    Private Sub _cadExportFileTypeComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
        RefreshListView()
    End Sub

    Private Sub _DebugButton_Click(sender As Object, e As EventArgs) Handles _debugButton.Click
        PerformDebug()
        ' Keeps the dialog open while the debug windows it owns are shown.
        Me.DialogResult = System.Windows.Forms.DialogResult.None
    End Sub

#End Region

End Class
