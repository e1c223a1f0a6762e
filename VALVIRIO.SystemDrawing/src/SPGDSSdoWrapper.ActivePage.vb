' Handles the active drawing page: it redraws ERV kit shape images at the tubing system's indoor
' unit zoom, hands page switches to the base class, disposes the text box, and re-raises the
' page's action mode changes as this wrapper's event.
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.ProcessImage
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Addin
Imports Belnedex.CadDrawing


Partial Public Class SPGDSSdoWrapper : Inherits SdoWrapperBase


#Region "new code C.1"

#Region "Event"


#End Region 'Event

#Region "New method"

    ''' <summary>
    ''' Skips a system with no ERV kit list and any kit without a shape; each image name comes from
    ''' the kit's Master.
    ''' </summary>
    Public Sub RefreshEERVKitView(ByVal ts As TubingSystem)
        If (Not (ts.ERVKits) Is Nothing) Then
            For Each ervKit As ERVKit In ts.ERVKits
                If (Not (ervKit.Shape) Is Nothing) Then
                    RefreshImageShapeImage(ervKit.Shape, getERVKitImageName(ervKit.Master), ts.IndoorUnitZoom)
                End If
            Next
        End If
    End Sub

    Public Overrides Sub SetActivePage(ByVal newPage As SdoPage)
        MyBase.SetActivePage(newPage)
    End Sub

    Public Sub ClearTextBox()
        If (_textBox IsNot Nothing) Then
            _textBox.Dispose()
        End If
    End Sub

    Private Sub _sdoActivePage_ActionModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sdoActivePage.ActionModeChanged
        ' Passes the page's own sender on, so handlers see the page rather than this wrapper.
        RaiseEvent ActionModeChanged(sender, e)
    End Sub

#End Region 'New method

#End Region 'new code C.1

End Class

