' Manages the isometric drawing part of the main window across its lifetime. On load it creates
' the Teigha service and, outside simple mode, the isometric page and its tool box.
' ShowIsometricTabPage then swaps the window's zoom controls and docked panels depending on
' whether the isometric tab is visible, and feeds the active document's isometric data to the tool
' box. On close the page and service are disposed and the tool box is detached from its data.
Imports System.ComponentModel
Imports C1.Win.C1Command
Imports C1.Win.C1Input
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Ribbon

Imports C1.Win.C1Report

Imports VALVIRIO.SystemDrawing.Model
Imports System.Windows.Forms
Imports MultiLanguageUtility
Imports ST.Common
Imports System.Math

Imports System.ComponentModel.Design

Imports VALVIRIO.SystemDrawing.BL

Imports Belnedex.Win.Drawing
Imports System.Windows.Forms.DataVisualization

Partial Public Class MainWindow
    Inherits MultiLanguageUtility.BaseMainWindow



#Region "Private fields"

#End Region


#Region "Windows Form Designer generated code"

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.

    Protected WithEvents _activeDocument As Document

#End Region


#Region "Isometric development"


    ''' <summary>
    ''' The Teigha service is created in every mode, but the page and tool box exist only when
    ''' simple mode is off, so later members check the mode or test them against Nothing before use.
    ''' </summary>
    Private Sub MainWindowIsometricView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _teighaService = New TeighaServices
        If Not RootConstants.IsSimpleMode Then
            _isometricPage = New IsometricDrawingPage(_isometricViewC1DockingTabPage)
            _isometricToolBox = New MainWindowIsometricViewToolBox(_isometricViewTabPage, _isometricPage)
            _isometricToolBox.Show()
        End If
    End Sub

    ''' <summary>
    ''' Runs under a wait cursor. Any exception is reported in a message box rather than thrown, and
    ''' the Finally block restores the previous cursor either way.
    ''' </summary>
    Private Sub ShowIsometricTabPage()
        Dim oldCursor = Cursor.Current
        Try
            Cursor.Current = Cursors.WaitCursor
            If Not RootConstants.IsSimpleMode Then
                If _isometricViewC1DockingTabPage.Visible Then
                    _zoomLabel.Visible = False
                    _zoomTrackBar.Visible = False
                    _systemInformationC1CommandDock.Hide()
                    _errorListC1CommandDock.Hide()
                    ' The collection is refreshed before it is handed to the tool box, so
                    ' RefreshToolBox builds from current data.
                    _activeDocument.IsometricDataCollection.Refresh()
                    _isometricToolBox.IsometricDatas = _activeDocument.IsometricDataCollection
                    _isometricToolBox.RefreshToolBox()
                    ' Clears the selection on the active system page while the isometric tab is
                    ' shown.
                    _activeSystem.SdoPage.Selection.Clear()
                Else
                    _zoomLabel.Visible = True
                    _zoomTrackBar.Visible = True
                    _systemInformationC1CommandDock.Show()
                    _errorListC1CommandDock.Show()
                    If _isometricToolBox IsNot Nothing Then
                        ' Flags the tool box as changed when leaving the isometric tab. This is
                        ' skipped if the tool box was never created.
                        _isometricToolBox.IsChanged = True
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = oldCursor
        End Try
    End Sub
    ''' <summary>
    ''' Releases isometric resources in order: the page, then the tool box data reference, then the
    ''' Teigha service. Each is set to Nothing afterwards, so a repeated call does nothing.
    ''' </summary>
    Private Sub me_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If _isometricPage IsNot Nothing Then
            If _isometricPage IsNot Nothing Then
                _isometricPage.Dispose()
                _isometricPage = Nothing
            End If
        End If


        If _isometricToolBox IsNot Nothing Then
            If _isometricToolBox.IsometricDatas IsNot Nothing Then
                _isometricToolBox.IsometricDatas = Nothing
            End If
        End If

        If _teighaService IsNot Nothing Then
            _teighaService.Dispose()
            _teighaService = Nothing
        End If
    End Sub

    Private Sub RefreshListViewItemIsometric()


    End Sub

    Private Sub CloseIsometricPage()
        If _isometricPage IsNot Nothing Then
            ' Clears the page by refreshing it with no content on a white background, then
            ' disables it. Nothing happens in simple mode, where the page is never created.
            _isometricPage.RefreshPage(Nothing, False, False, Color.White)
            _isometricPage.Enabled(False)
        End If
    End Sub

#End Region


    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Only the designer's components container is disposed here, and the base class
            ' Dispose still runs in Finally if that throws.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
