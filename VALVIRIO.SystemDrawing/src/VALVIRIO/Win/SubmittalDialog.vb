' Imports PDF submittal files between a folder the user picks and a SubmittalData folder under My
' Documents, or exports them the other way, then shows which files were copied and which failed.
' The constructor asks for the folder, then runs the import or export. Each run uses two
' background passes over one shared argument object. The check pass validates file names and
' counts clashes, the user is asked once whether to overwrite, and the copy pass updates each
' entry's result. The final list feeds two result grids.
Imports VALVIRIO.SystemDrawing
Imports VALVIRIO.SystemDrawing.Model
Imports System.ComponentModel

Namespace Global.VALVIRIO.Win
Partial Friend Class SubmittalDialog
    Inherits VALVIRIO.SystemDrawing.DialogBase

    ''' <summary>
    ''' RunWorkerAsyncArgument
    ''' </summary>
    Public Class SubmittalDataRunWorkerAsyncArgument
        Inherits ReportManeger.RunWorkerAsyncArgument

        ''' <summary>
        ''' Source and destination are fixed at construction: import passes the picked folder first,
        ''' export passes SubmittalPath first.
        ''' </summary>
        Public Sub New(fromPath As String, toPath As String)
            _fromPath = fromPath
            _toPath = toPath
        End Sub

        Private _fromPath As String = ""
        Public ReadOnly Property FromPath As String
            Get
                Return Me._fromPath
            End Get
        End Property
        Private _toPath As String = ""
        Public ReadOnly Property ToPath As String
            Get
                Return Me._toPath
            End Get
        End Property
        ''' <summary>
        ''' Starts as an empty list so the check pass can add entries without creating it; the copy
        ''' pass rewrites entries in place by index.
        ''' </summary>
        Private _submittalDatas As New List(Of SubmittalDataInfo)
        Public Property SubmittalDatas As List(Of SubmittalDataInfo)
            Get
                Return Me._submittalDatas
            End Get
            Set(value As List(Of SubmittalDataInfo))
                Me._submittalDatas = value
            End Set
        End Property

        ''' <summary>
        ''' Counts files whose name (and, on import, model) check passed, including those already
        ''' present at the destination.
        ''' </summary>
        Private _moveCount As Integer = 0
        Public Property MoveCount As Integer
            Get
                Return Me._moveCount
            End Get
            Set(value As Integer)
                Me._moveCount = value
            End Set
        End Property
        ''' <summary>
        ''' Subset of MoveCount whose file name already exists in ToPath; a nonzero value triggers
        ''' the overwrite prompt.
        ''' </summary>
        Private _existCount As Integer = 0
        Public Property ExistCount As Integer
            Get
                Return Me._existCount
            End Get
            Set(value As Integer)
                Me._existCount = value
            End Set
        End Property


        ''' <summary>
        ''' Set only by the overwrite prompt; when False, entries marked Exist are not copied.
        ''' </summary>
        Private _isReplace As Boolean = False
        Public Property IsReplace As Boolean
            Get
                Return Me._isReplace
            End Get
            Set(value As Boolean)
                Me._isReplace = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A value type, so a copy taken from a List must be written back by index for changes to
    ''' stick.
    ''' </summary>
    Public Structure SubmittalDataInfo
        Public FilePath As String
        Public FileName As String
        Public ModelName As String
        Public Result As checkResult
    End Structure

    ''' <summary>
    ''' Done is 0, so a freshly created SubmittalDataInfo reads as Done until its Result is
    ''' assigned.
    ''' </summary>
    Public Enum checkResult
        Done = 0
        ImportFileNameFormatIncorrect
        ModelNameOfImportFileDoesNotExist
        SystemErrorHasOccurred
        Exist
    End Enum
    ''' <summary>
    ''' Column indexes of the completed grid, starting at 0.
    ''' </summary>
    Public Enum ComplatedCols
        No
        FileName
        ModelName
    End Enum
    ''' <summary>
    ''' Column indexes of the failed grid; Err holds the localized reason text.
    ''' </summary>
    Public Enum FailedCols
        No
        FileName
        ModelName
        Err
    End Enum

    Private _isImport As Boolean
    Public Property IsImport As Boolean
        Get
            Return Me._isImport
        End Get
        Set(value As Boolean)
            Me._isImport = value
        End Set
    End Property

    ''' <summary>
    ''' Built once per dialog; the folder itself is only created by the copy pass when something is
    ''' copied into it.
    ''' </summary>
    Private _submittalPath As String = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "SubmittalData")
    Public ReadOnly Property SubmittalPath As String
        Get
            Return Me._submittalPath
        End Get
    End Property

    Private _folderPath As String = ""
    Public Property FolderPath As String
        Get
            Return Me._folderPath
        End Get
        Set(value As String)
            Me._folderPath = value
        End Set
    End Property
    ''' <summary>
    ''' Accumulates the copy pass's entries and is the sole input of showResult.
    ''' </summary>
    Private _result As List(Of SubmittalDataInfo) = Nothing
    Public Property Result As List(Of SubmittalDataInfo)
        Get
            Return Me._result
        End Get
        Set(value As List(Of SubmittalDataInfo))
            Me._result = value
        End Set
    End Property

    Public Sub New(root As Root, isImport As Boolean)
        MyBase.New(root)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        InitializeForm()

        'Set Window Location
        Me.initializeWindow(Me)

        Me.IsImport = isImport

        Me.Result = New List(Of SubmittalDataInfo)

        ' Cancelling the folder picker skips all work, leaving FolderPath empty and Result empty.
        If (Me.selectFolderPath) Then
            Dim itemStatus As Boolean = False

            If (Me.IsImport) Then
                Me.Text = Me.getString("D0067F0000")
                itemStatus = Me.doImport
            Else
                Me.Text = Me.getString("D0067F0003")
                itemStatus = Me.doExport
            End If

            ' A run whose pass did not report success clears FolderPath, so an empty FolderPath
            ' after construction means nothing was done; only successful runs reach the grids.
            If Not itemStatus Then
                Me.FolderPath = ""
            Else
                '結果画面をバックグラウンドで表示する
                Me.showResult()
            End If
        End If
    End Sub

    Private Function selectFolderPath() As Boolean
        ' Cleared first so that a cancelled picker never leaves a stale path behind.
        Me.FolderPath = ""
        Using selectdialog As New FolderBrowserDialog
            If (selectdialog.ShowDialog = DialogResult.OK) Then
                Me.FolderPath = selectdialog.SelectedPath
                Return True
            End If
        End Using
        Return False
    End Function
    ''' <summary>
    ''' Calls check, optional prompt and copy in that order; the prompt needs ExistCount from check,
    ''' and copy needs IsReplace from the prompt.
    ''' </summary>
    Private Function doImport() As Boolean
        Dim messageTitle As String = Me.getString("D0001F0027")
        Dim messageContent As String = Me.getString("D0013F0014")
        ' Import direction: picked folder to SubmittalPath.
        Dim arg As New SubmittalDataRunWorkerAsyncArgument(Me.FolderPath, Me.SubmittalPath)

        '読み込みファイルのチェック
        Dim check As New AnotherThreadProgress
        AddHandler check.DoWork, AddressOf Me.check_AnotherThreadProgress_DoWork
        ' arg is read right after this call, so the flow relies on the call returning only once
        ' DoWork has finished and filled arg.
        check.RunWorkerAsync(Me._root.MainWindow, messageTitle, messageContent, False, arg)

        ' Status stays False if the pass did not reach its last line, which ends the run before
        ' any copying.
        If Not arg.Status Then Return arg.Status

        ' Without clashes no prompt appears and IsReplace keeps its False default.
        If (0 < arg.ExistCount) Then arg.IsReplace = Me.isReplaceFiles(arg.MoveCount, arg.ExistCount)

        Dim copy As New AnotherThreadProgress
        AddHandler copy.DoWork, AddressOf Me.copy_AnotherThreadProgress_DoWork
        copy.RunWorkerAsync(Me._root.MainWindow, messageTitle, messageContent, False, arg)

        If Not arg.Status Then Return arg.Status

        ' Entries skipped as Exist are added too; showResult filters them out.
        Me.Result.AddRange(arg.SubmittalDatas)
        Return arg.Status
    End Function
    ''' <summary>
    ''' Mirrors doImport with the paths swapped: SubmittalPath to the picked folder.
    ''' </summary>
    Private Function doExport() As Boolean
        Dim messageTitle As String = Me.getString("D0001F0023")
        Dim messageContent As String = Me.getString("D0013F0014")
        Dim arg As New SubmittalDataRunWorkerAsyncArgument(Me.SubmittalPath, Me.FolderPath)

        '読み込みファイルのチェック
        Dim check As New AnotherThreadProgress
        AddHandler check.DoWork, AddressOf Me.check_AnotherThreadProgress_DoWork
        check.RunWorkerAsync(Me._root.MainWindow, messageTitle, messageContent, False, arg)

        If Not arg.Status Then Return arg.Status

        If (0 < arg.ExistCount) Then arg.IsReplace = Me.isReplaceFiles(arg.MoveCount, arg.ExistCount)

        Dim copy As New AnotherThreadProgress
        AddHandler copy.DoWork, AddressOf Me.copy_AnotherThreadProgress_DoWork
        copy.RunWorkerAsync(Me._root.MainWindow, messageTitle, messageContent, False, arg)

        If Not arg.Status Then Return arg.Status

        Me.Result.AddRange(arg.SubmittalDatas)
        Return arg.Status
    End Function

    ''' <summary>
    ''' Scans only the top level of FromPath for *.pdf and records one entry per file; a missing
    ''' FromPath yields no entries yet still reports success.
    ''' </summary>
    Private Sub check_AnotherThreadProgress_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Dim arg As SubmittalDataRunWorkerAsyncArgument = DirectCast(e.Argument, SubmittalDataRunWorkerAsyncArgument)

        arg.Status = False

        Dim filePaths() As String = If(System.IO.Directory.Exists(arg.FromPath), System.IO.Directory.GetFiles(arg.FromPath, "*.pdf", System.IO.SearchOption.TopDirectoryOnly), New String() {})
        For Each filePath As String In filePaths
            Dim data As New SubmittalDataInfo
            data.FilePath = filePath
            data.FileName = System.IO.Path.GetFileName(filePath)
            ' Passing IsImport as checkMaster means the master lookup runs only on import, so
            ' export can never yield ModelNameOfImportFileDoesNotExist. ModelName is filled only
            ' when the name format is valid.
            data.Result = Me.checkPDF(filePath, data.ModelName, Me.IsImport)

            If (checkResult.Done = data.Result) Then
                arg.MoveCount += 1
                ' A clash is tested by file name alone, e.g. "ABC_01.pdf" counts if ToPath already
                ' holds a file of that name, whatever its content.
                If (System.IO.File.Exists(System.IO.Path.Combine(arg.ToPath, data.FileName))) Then
                    data.Result = checkResult.Exist
                    arg.ExistCount += 1
                End If
            End If

            arg.SubmittalDatas.Add(data)
        Next

        arg.Status = True
    End Sub
    ''' <summary>
    ''' Copies each entry that passed the check, plus clashing ones when the user agreed to replace,
    ''' and records Done or SystemErrorHasOccurred per entry.
    ''' </summary>
    Private Sub copy_AnotherThreadProgress_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Dim argThread As AnotherThreadProgress = DirectCast(sender, AnotherThreadProgress)
        Dim arg As SubmittalDataRunWorkerAsyncArgument = DirectCast(e.Argument, SubmittalDataRunWorkerAsyncArgument)

        arg.Status = False

        Dim data As SubmittalDataInfo
        For index As Integer = 0 To arg.SubmittalDatas.Count - 1
            ' data is a copy of the structure; the assignment back through Item(index) after the
            ' Try is what stores the new Result in the list.
            data = arg.SubmittalDatas.Item(index)

            If ((checkResult.Done = data.Result) OrElse (checkResult.Exist = data.Result AndAlso arg.IsReplace)) Then
                Dim messageContent As String = Me.getString(If(Me.IsImport, "D0001F0027", "D0001F0023"))
                ' Appends the file name and a 1-based position, e.g. the third of ten entries
                ' shows " ABC_01.pdf(3/10)".
                messageContent &= String.Format(" {0}({1}/{2})", data.FileName, index + 1, arg.SubmittalDatas.Count)
                argThread.ReportProgress(messageContent)

                Try
                    ' Inside the Try so a failure to create the folder marks the entry as a system
                    ' error instead of ending the pass.
                    If Not System.IO.Directory.Exists(arg.ToPath) Then
                        System.IO.Directory.CreateDirectory(arg.ToPath)
                    End If

                    ' Overwrite is True so replaced clashing files succeed; a failed copy affects
                    ' only this entry.
                    System.IO.File.Copy(data.FilePath, System.IO.Path.Combine(arg.ToPath, data.FileName), True)
                    data.Result = checkResult.Done
                Catch ex As Exception
                    data.Result = checkResult.SystemErrorHasOccurred
                End Try

                'Updata
                arg.SubmittalDatas.Item(index) = data
            End If
        Next

        arg.Status = True
    End Sub
    ''' <summary>
    ''' Rebuilds both grids from Result: Done rows go to the completed grid, Exist rows (clashes the
    ''' user chose not to replace) are left out, and every other result goes to the failed grid.
    ''' </summary>
    Private Sub showResult()
        If (Me.Result Is Nothing) Then Return

        If (Me.IsImport) Then
            Me._completedGroupBox.Text = Me.getString("D0067F0001")
            Me._failedGroupBox.Text = Me.getString("D0067F0002")
        Else
            Me._completedGroupBox.Text = Me.getString("D0067F0004")
            Me._failedGroupBox.Text = Me.getString("D0067F0005")
        End If

        Me._completedFlexGrid.BeginUpdate()
        Me._failedFlexGrid.BeginUpdate()

        With Me._completedFlexGrid
            .Rows.Fixed = 1
            ' Count 1 with one fixed row drops any earlier data rows and keeps only the header.
            .Rows.Count = 1
            .Item(0, ComplatedCols.No) = Me.getString("D0067F0006")
            .Item(0, ComplatedCols.FileName) = Me.getString("D0001F0009")
            .Item(0, ComplatedCols.ModelName) = Me.getString("D0067F0007")
        End With

        With Me._failedFlexGrid
            .Rows.Fixed = 1
            .Rows.Count = 1
            .Item(0, FailedCols.No) = Me.getString("D0067F0006")
            .Item(0, FailedCols.FileName) = Me.getString("D0001F0009")
            .Item(0, FailedCols.ModelName) = Me.getString("D0067F0007")
            .Item(0, FailedCols.Err) = Me.getString("D0067F0008")
        End With

        Dim completedCnt As Integer = 0
        Dim failedCnt As Integer = 0
        Dim gridIndex As Integer
        For Each data As SubmittalDataInfo In Result
            If (checkResult.Exist = data.Result) Then Continue For

            If (checkResult.Done = data.Result) Then
                With Me._completedFlexGrid
                    .Rows.Add()
                    completedCnt += 1
                    ' Data rows start below the header; with Fixed = 1, the third completed entry
                    ' lands on grid row 3.
                    gridIndex = .Rows.Fixed + completedCnt - 1
                    .Item(gridIndex, ComplatedCols.No) = completedCnt
                    .Item(gridIndex, ComplatedCols.FileName) = data.FileName
                    .Item(gridIndex, ComplatedCols.ModelName) = data.ModelName
                End With
            Else
                With Me._failedFlexGrid
                    .Rows.Add()
                    failedCnt += 1
                    gridIndex = .Rows.Fixed + failedCnt - 1
                    .Item(gridIndex, FailedCols.No) = failedCnt
                    .Item(gridIndex, FailedCols.FileName) = data.FileName
                    ' Left blank for every failure, even when a model name was parsed.
                    .Item(gridIndex, FailedCols.ModelName) = ""

                    ' Only the three failure results reach this branch, since Done and Exist are
                    ' handled above.
                    Select Case data.Result
                        Case checkResult.ImportFileNameFormatIncorrect
                            .Item(gridIndex, FailedCols.Err) = Me.getString("D0067F0009")
                        Case checkResult.ModelNameOfImportFileDoesNotExist
                            .Item(gridIndex, FailedCols.Err) = Me.getString("D0067F0010")
                        Case checkResult.SystemErrorHasOccurred
                            .Item(gridIndex, FailedCols.Err) = Me.getString("D0067F0011")
                    End Select
                End With
            End If
        Next

        Me._completedFlexGrid.EndUpdate()
        Me._failedFlexGrid.EndUpdate()
    End Sub

    ''' <summary>
    ''' Accepts names of the form model + "_" + two digits, before the extension; e.g.
    ''' "ABC-123_05.pdf" gives modelName "ABC-123". modelName is written only once the format checks
    ''' pass.
    ''' </summary>
    Private Function checkPDF(filePath As String, ByRef modelName As String, Optional checkMaster As Boolean = True) As checkResult
        Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(filePath)
        '3桁以下だとNG
        If (fileName.Length < 4) Then
            ' Four characters is the minimum: at least one model character plus "_" and two
            ' digits.
            Return checkResult.ImportFileNameFormatIncorrect
        End If

        '3桁から2桁目が"_"でなければNG
        If Not (fileName.Substring(fileName.Length - 3, 1) = "_") Then
            ' The character three from the end must be the underscore separator.
            Return checkResult.ImportFileNameFormatIncorrect
        End If

        '末尾2桁が0~9でなけばNG
        If Not (Me.isAsciiDigit(fileName.Substring(fileName.Length - 2))) Then
            ' The two-character string is converted to Char, and VB takes its first character, so
            ' this tests the second-to-last character.
            Return checkResult.ImportFileNameFormatIncorrect
        End If

        '末尾が0~9でなけばNG
        If Not (Me.isAsciiDigit(fileName.Substring(fileName.Length - 1))) Then
            ' Together with the previous test this requires both trailing characters to be 0–9;
            ' "AB_1x" fails here.
            Return checkResult.ImportFileNameFormatIncorrect
        Else
            ' Everything before the "_NN" suffix is the model name.
            modelName = fileName.Substring(0, fileName.Length - 3)
        End If

        '実行ファイルの型番がMST(マスターデータ)に存在しない
        If (checkMaster AndAlso Not Me.existMaster(modelName)) Then
            ' Only reached when checkMaster is True, which on this dialog means import.
            Return checkResult.ModelNameOfImportFileDoesNotExist
        End If

        Return checkResult.Done
    End Function
    ''' <summary>
    ''' Only ASCII 0–9 pass; full-width or other Unicode digits do not.
    ''' </summary>
    Private Function isAsciiDigit(c As Char) As Boolean
        Return ("0"c <= c AndAlso c <= "9"c)
    End Function
    ''' <summary>
    ''' Linear search that stops at the first exact match across the master collections in
    ''' FixedDatas. Some collections are matched on ModelName and others on ModelNumber.
    ''' </summary>
    Private Function existMaster(modelName As String) As Boolean

        For Each tmp As FixedOutdoorUnit In FixedDatas.OutdoorUnits
            If (tmp.ModelName = modelName) Then Return True
        Next

        For Each tmp As FixedIndoorUnit In FixedDatas.IndoorUnits
            If (tmp.ModelName = modelName) Then Return True
        Next

        For Each tmp As FixedDXKit_Detail In FixedDatas.DXKit_Details
            If (tmp.ModelName = modelName) Then Return True
        Next

        For Each tmp As FixedVentilator In FixedDatas.Ventilators
            If (tmp.ModelName = modelName) Then Return True
        Next

        For Each tmp As FixedRemoteController In FixedDatas.RemoteControllers
            ' Controllers and option parts are keyed by ModelNumber rather than ModelName.
            If (tmp.ModelNumber = modelName) Then Return True
        Next

        For Each tmp As FixedCentralController In FixedDatas.CentralControllers
            If (tmp.ModelNumber = modelName) Then Return True
        Next

        For Each tmp As FixedIndoorUnit_Option In FixedDatas.IndoorUnit_Options
            If (tmp.ModelNumber = modelName) Then Return True
        Next

        For Each tmp As FixedOutdoorUnit_Option In FixedDatas.OutdoorUnit_Options
            If (tmp.ModelNumber = modelName) Then Return True
        Next

        For Each tmp As FixedBranch In FixedDatas.Branches
            If (tmp.ModelName = modelName) Then Return True
        Next

        For Each tmp As FixedHeaderBranch In FixedDatas.HeaderBranches
            If (tmp.ModelName = modelName) Then Return True
        Next

        For Each tmp As FixedFlowSelector In FixedDatas.FlowSelectors
            If (tmp.ModelName = modelName) Then Return True
        Next

        For Each tmp As FixedPMVKit In FixedDatas.PMVKits
            If (tmp.ModelName = modelName) Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns True only when the user answers Yes; the message receives both counts and the paths
    ''' in copy direction.
    ''' </summary>
    Private Function isReplaceFiles(itemCount As Integer, existCount As Integer) As Boolean
        ' Guards against showing the prompt with nothing to copy.
        If (itemCount <= 0) Then Return False

        Dim msg As SubmittalMessage
        ' Source then destination, matching the direction the copy pass will use.
        If Me.IsImport Then
            msg = New SubmittalMessage(Me._root, itemCount, existCount, Me.FolderPath, Me.SubmittalPath)
        Else
            msg = New SubmittalMessage(Me._root, itemCount, existCount, Me.SubmittalPath, Me.FolderPath)
        End If

        If (msg.ShowDialog(Me._root.MainWindow) = DialogResult.Yes) Then Return True

        Return False
    End Function
End Class
End Namespace
