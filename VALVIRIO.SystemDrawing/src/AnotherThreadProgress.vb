' Runs caller-supplied work on a BackgroundWorker while a modal progress window is shown, so
' RunWorkerAsync does not return until the work has ended. The window's Shown event starts the
' worker, and the worker's DoWork is forwarded to this object's DoWork event. The worker's
' completion closes the window, which ends ShowDialog and lets RunWorkerAsync dispose both
' objects. Work code calls ReportProgress to send text to the window and an argument to
' ProgressChanged listeners. It polls CancellationPending, which the window's Cancel event sets,
' and Result keeps what the DoWork handler left in e.Result.
Imports System.Windows.Forms
Imports MultiLanguageUtility

Public Class AnotherThreadProgress
    Public Event DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
    Public Event ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)

    Private WithEvents _progressWindow As ProgressWindow = Nothing
    Private WithEvents _backgroundWorker As System.ComponentModel.BackgroundWorker = Nothing
    ''' <summary>
    ''' Held until the window is shown, then handed to the worker as DoWorkEventArgs.Argument.
    ''' </summary>
    Private _runWorkerAsyncArgment As Object = Nothing
    Private _cancellationPending As Boolean = False
    Private _result As Object = Nothing

    ''' <summary>
    ''' Carries window text and a separate listener argument together through the worker's single
    ''' UserState slot.
    ''' </summary>
    Protected Class ReportProgressArgment
        Public ReadOnly ProgressText As String = Nothing
        Public ReadOnly Argment As Object = Nothing
        Public Sub New(ByVal progressText As String, ByVal argment As Object)
            Me.ProgressText = progressText
            Me.Argment = argment
        End Sub
    End Class

    Private resource As ResourceUtility = ResourceUtility.GetInstance()

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Resets state left from a previous run; the worker and window exist only for the duration of
    ''' this call.
    ''' </summary>
    Public Sub RunWorkerAsync(ByVal ownerWindow As Form, ByVal progressWindowTitle As String, ByVal firstTextProgress As String, ByVal isCancelSupport As Boolean, ByVal argment As Object)
        _runWorkerAsyncArgment = argment
        _cancellationPending = False
        _result = Nothing

        _backgroundWorker = New System.ComponentModel.BackgroundWorker
        _backgroundWorker.WorkerReportsProgress = True
        _backgroundWorker.WorkerSupportsCancellation = isCancelSupport
        _progressWindow = New ProgressWindow(progressWindowTitle, firstTextProgress, isCancelSupport)
        _progressWindow._cancelButton.Text = resource.GetString("D0030F0028")
        If Not ownerWindow Is Nothing Then
            ' ShowDialog returns only once the window closes, normally through RunWorkerCompleted,
            ' so the disposal below runs after the work ends.
            _progressWindow.ShowDialog(ownerWindow)
        Else
            _progressWindow.ShowDialog()
        End If
        _progressWindow.Dispose()
        _progressWindow = Nothing
        _backgroundWorker.Dispose()
        _backgroundWorker = Nothing
    End Sub

    Public Sub ReportProgress(ByVal progressText As String)
        ReportProgress(progressText, Nothing)
    End Sub

    ''' <summary>
    ''' Does nothing when no run is active; the percentage is always reported as 0.
    ''' </summary>
    Public Sub ReportProgress(ByVal progressText As String, ByVal argment As Object)
        If Not _backgroundWorker Is Nothing Then
            _backgroundWorker.ReportProgress(0, New ReportProgressArgment(progressText, argment))
        End If
    End Sub

    Public ReadOnly Property CancellationPending() As Boolean
        Get
            Return _cancellationPending
        End Get
    End Property

    Public ReadOnly Property Result() As Object
        Get
            Return _result
        End Get
    End Property

    ''' <summary>
    ''' Starting the work here rather than in RunWorkerAsync ensures the window exists before
    ''' progress or completion handlers touch it.
    ''' </summary>
    Private Sub _progressWindow_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles _progressWindow.Shown
        _backgroundWorker.RunWorkerAsync(_runWorkerAsyncArgment)
    End Sub

    Private Sub _progressWindow_Cancel(ByVal sender As Object, ByVal e As System.EventArgs) Handles _progressWindow.Cancel
        ' Only the first request changes the text and calls CancelAsync; later Cancel events just
        ' set the flag again.
        If Not _backgroundWorker.CancellationPending Then
            _progressWindow.TextProgress = resource.GetString("D0011F0001")
            _backgroundWorker.CancelAsync()
        End If
        _cancellationPending = True
    End Sub

    Private Sub _backgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _backgroundWorker.DoWork
        RaiseEvent DoWork(Me, e)
        ' Runs on the worker thread after the handlers return, so Result holds whatever they
        ' assigned to e.Result.
        _result = e.Result
    End Sub

    Private Sub _backgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _backgroundWorker.ProgressChanged
        Dim reportProgressArgment As ReportProgressArgment = TryCast(e.UserState, ReportProgressArgment)
        If Not reportProgressArgment Is Nothing Then
            ' A Nothing text keeps the window's current text, so ReportProgress(Nothing, arg) only
            ' notifies listeners.
            If Not _progressWindow Is Nothing AndAlso Not reportProgressArgment.ProgressText Is Nothing Then
                _progressWindow.TextProgress = reportProgressArgment.ProgressText
            End If
            RaiseEvent ProgressChanged(Me, New System.ComponentModel.ProgressChangedEventArgs(e.ProgressPercentage, reportProgressArgment.Argment))
        Else
            ' Progress reports that are not wrapped in ReportProgressArgment are forwarded
            ' unchanged.
            RaiseEvent ProgressChanged(Me, e)
        End If
    End Sub

    Private Sub _backgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _backgroundWorker.RunWorkerCompleted
        If Not _progressWindow Is Nothing Then
            _progressWindow.Close()
        End If
    End Sub
End Class
