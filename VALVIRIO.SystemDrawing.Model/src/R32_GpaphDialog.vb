' Lets the user pick a room from the list given to the constructor and shows that room's R32 graph
' control filling a panel. The constructor empties the panel, then fills the combo. Selecting the
' first room raises SelectedIndexChanged, which docks that room's graph into the panel. The build
' region key chooses the font and whether the JP or the other information object supplies the
' graph.
Option Explicit On
Option Strict On

Public Class R32_GpaphDialog
    Inherits DialogBaseBase

    Private _roomlist As List(Of Room) = Nothing

    ''' <summary>
    ''' Create instance
    ''' </summary>
    ''' <param name="roomList">Room list</param>
    Public Sub New(ByVal roomList As List(Of Room))
        
        ' この呼び出しはデザイナーで必要です。
        Me.InitializeComponent()


        If (GetBuildRegionKey() = FirstRegionKeys.Japanese) Then
            Me.Font = New Font("Meiryo UI", 9)
        End If


        ' Initialize instance windows
        Me.initializeWindow(Me)


        _graphPanel.BorderStyle = BorderStyle.FixedSingle

        ' Counts down because disposing a child removes it from the collection, so ascending
        ' indexes would skip controls.
        For i As Integer = _graphPanel.Controls.Count - 1 To 0 Step -1
            _graphPanel.Controls(i).Dispose()
        Next
        _graphPanel.Controls.Clear()
        ' Save room list
        _roomlist = roomList

        ' Initialize combo
        Me.InitializeCombo()
    End Sub


#Region "Private Methods "

    ''' <summary>
    ''' Initialize Combo
    ''' </summary>
    Private Sub InitializeCombo()

        Me._roomCombo.Items.Clear()
        ' Rooms are added as objects, so the combo shows each Room's ToString text and
        ' SelectedItem casts back to Room.
        Me._roomCombo.Items.AddRange(Me._roomlist.ToArray())
        If Me._roomCombo.Items.Count > 0 Then
            ' Setting index 0 raises SelectedIndexChanged, so the first graph shows on opening; an
            ' empty list leaves the panel blank.
            Me._roomCombo.SelectedIndex = 0
        End If

    End Sub

#End Region

#Region "UI Events "

    ''' <summary>
        ''' RoomCombo SelectedIndexChanged Event 
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
    Private Sub _roomCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _roomCombo.SelectedIndexChanged

        Dim room As Room = TryCast(Me._roomCombo.SelectedItem, Room)


        If (GetBuildRegionKey() = FirstRegionKeys.Japanese) Then
            ' A room without a graph leaves the previously shown graph in the panel.
            If (room IsNot Nothing) AndAlso (room.R32InformationJP.Graph IsNot Nothing) Then
                ' Clear detaches without disposing, so a graph can be shown again when its room is
                ' reselected.
                Me._graphPanel.Controls.Clear()
                Me._graphPanel.Controls.Add(room.R32InformationJP.Graph)
                room.R32InformationJP.Graph.Dock = DockStyle.Fill
            End If
        Else
            If (room IsNot Nothing) AndAlso (room.R32Information.Graph IsNot Nothing) Then
                Me._graphPanel.Controls.Clear()
                Me._graphPanel.Controls.Add(room.R32Information.Graph)
                room.R32Information.Graph.Dock = DockStyle.Fill
            End If
        End If
    End Sub

    ''' <summary>
    ''' CloseButton Click Event 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _closeButton_Click(sender As Object, e As EventArgs) Handles _closeButton.Click

        Me.Close()

    End Sub

#End Region
End Class
