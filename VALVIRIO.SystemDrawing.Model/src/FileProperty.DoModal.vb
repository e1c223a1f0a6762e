' Prepares the property dialog for a document and, optionally, a chosen tubing system, doing all
' setup inside the loading flags. It initializes the window, binds the document, builds floor and
' room collections from the selected system, then sets up the room grid and temperatures. After
' the system-type radio buttons are reset and the selection routine runs, the system-loading flag
' is cleared and mode-specific controls are hidden.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports VALVIRIO.UI.Model
Imports VALVIRIO.Report
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports System.Collections.Generic
Imports System.ComponentModel.Design
Imports Belnedex.Win

Partial Public Class FileProperty
    Inherits DialogBaseBase

#Region "Public"
#End Region


#Region "Event"

    Public Event RefreshInfo As RefreshInfoEventHandler

#End Region


    Public Property SelectedSystemDivision() As FixedSystemDivision
        Get
            Return _SelectedSystemDivision
        End Get
        Set(ByVal value As FixedSystemDivision)
            _SelectedSystemDivision = value
        End Set
    End Property

#Region "Private"
    '-- dataLoading flag

    '### 2013.11.26 FileProperty改造 ###

#End Region

    ''' <summary>
    ''' The mode is stored for later use, and a missing system falls back to the document's active
    ''' system.
    ''' </summary>
    Public Overloads Sub DoModal(mode As PropertyMode, _
                                 document As Document, _
                                 Optional ts As TubingSystem = Nothing, _
                                 Optional properties As List(Of KeyValuePair(Of String, Object)) = Nothing)

        Me._isDoModal = True
        Me._properties = properties
        ' Data loading stays true only through initializeWindow, while system loading stays true
        ' until the radio buttons are processed.
        Me._dataLoading = True
        Me._systemLoading = True
        Me.initializeWindow(Me)
        Me.StartPosition = FormStartPosition.CenterParent
        Me._dataLoading = False

        ' These are recreated on each call, so per-room values recorded during an earlier call are
        ' discarded.
        Me._tabChangedRoomCool = New Dictionary(Of Room, Decimal)
        Me._tabChangedRoomSens = New Dictionary(Of Room, Decimal)
        Me._tabChangedRoomHeat = New Dictionary(Of Room, Decimal)

        ' Records the 60 Hz button's position as it stands after window initialization.
        Me._save60HzLocation = Me._60HzRadioBtn.Location

        ' CurrentDocument must be set here, before CheckCycle and before the Floors and Rooms collections
        ' below are built from it.
        CurrentDocument = document
        Call CheckCycle()

        '-- Temperature 表示調整
        Me._decimalLength = 1
        Me._calcTemp = New CalcTemperature(document.AppConfig)

        Me._mode = mode
        If (ts Is Nothing) Then
            Me._activeSystem = CurrentDocument.ActiveSystem
        Else
            Me._activeSystem = ts
        End If
        ' Selection is cleared only when a system and its page both exist.
        If Not Me._activeSystem Is Nothing Then
            If Not Me._activeSystem.SdoPage Is Nothing Then
                If Me._activeSystem.SdoPage.Selection.Any() = True Then
                    Me._activeSystem.SdoPage.Selection.Clear()
                End If
            End If
        End If

        ' Both collections start empty on the current document and stay empty when no system is
        ' available.
        Me._activefloors = New Floors(CurrentDocument, Nothing)
        Me._activeRooms = New Rooms(CurrentDocument, Nothing)

        If Not Me._activeSystem Is Nothing Then
            Me._activefloors.Import(Me._activeSystem.Floors)
            Me._activeRooms.Import(Me._activeSystem.Rooms)
        End If

        Call Me.roomGlidInithial()

        Call TemperatureInithialize()

        Me._radioButtonList = New List(Of RadioButton)
        Me._radioButtonList.Add(Me._systemTypeStandard)
        Me._radioButtonList.Add(Me._systemType2ndRadio)
        Me._radioButtonList.Add(Me._systemType3rdRadio)

        ' Tags are cleared before the selection routine runs.
        For Each rdo As RadioButton In Me._radioButtonList
            rdo.Tag = Nothing
        Next
        Me.ExecuteSelectionControl_ForLC()

        Me._systemLoading = False

        If RootConstants.IsSimpleMode Then
            SimpleModeHide()
        End If
        ' These controls are hidden in every mode, unlike the simple-mode hiding above.
        Me._drawingNameTextBox.Visible = False
        Me._drawingNameLabel.Visible = False

    End Sub

End Class
