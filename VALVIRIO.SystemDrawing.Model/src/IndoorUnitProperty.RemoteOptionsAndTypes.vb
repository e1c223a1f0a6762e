' Lists the remote controllers allowed for the active system and pushes preset remote-controller
' and panel choices into the dialog's combo boxes. GetRemoteControllers filters the fixed
' remote-controller table by the active system's wireless setting when that system is custom,
' unless forceAll is set. ForceSetCustomOptions_OLD looks up detail data by the outdoor master key
' and the selected indoor model key, then writes model numbers into the header and panel combos.
' ForceSetCustomOptions fills only the header combo, from wired or wireless selections already
' held in fields. The nested enums and unitStates class describe per-unit grouping, controller and
' owner state.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.CompilerServices

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Sizer
Imports C1.Win.C1Command

Imports ST.Library.UI
Imports ST.Library.UI.NumericEditor

Imports ST.Base
Imports ST.BaseLib

Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.ACETComboBox
Imports VALVIRIO.SystemDrawing.Model.FixedDatas


Partial Public Class IndoorUnitProperty
    Inherits DialogBaseBase

    Public Delegate Sub RefreshInfoEventHandler()

#Region " 内部変数定義 "
    ' モード設定リモコン
    ' 無線機器

#End Region


#Region " Windows フォーム サーバ コントロール定義 "

    ''' <summary>指定系統で使用可能なリモコンを全て取得します。</summary>
    Private Function GetRemoteControllers(Optional ByVal forceAll As Boolean = False) As List(Of FixedRemoteController)
        ' A new list is always returned, empty when nothing matches, so callers never receive
        ' Nothing.
        Dim _newList As New List(Of FixedRemoteController)

        ' The query is deferred, so the Where clauses below stack onto it and run only when Any
        ' and AddRange enumerate it.
        Dim _rmcs = From rmc In FixedDatas.RemoteControllers
                          Select rmc

        ' With forceAll, or with no active system, or with a non-custom system, the whole table is
        ' returned unfiltered.
        If Not (forceAll) Then
            If Not _activeSystem Is Nothing AndAlso _activeSystem.IsCustom Then
                ' A custom system gets only one kind of controller: wireless ones when
                ' LC_UseWireless is set, otherwise wired ones.
                If _activeSystem.LC_UseWireless Then
                    _rmcs = (From rmc In _rmcs Where rmc.IsWireless)
                Else
                    _rmcs = (From rmc In _rmcs Where Not rmc.IsWireless)
                End If
            End If
        End If

        If _rmcs.Any Then _newList.AddRange(_rmcs)

        Return _newList
    End Function

    ''' <summary>
    ''' Returns False when there is no active system, so callers need no separate Nothing check.
    ''' </summary>
    Private Function IsLCStdCombi() As Boolean
        Dim rtn As Boolean = False

        If _activeSystem IsNot Nothing AndAlso _
            _activeSystem.IsAvailableStdCombi Then
            rtn = True
        End If

        Return rtn
    End Function

    Private Function ForceSetCustomOptions_OLD() As Boolean
        Dim rtn As Boolean = False

        ' Each of these early exits returns False: no system, a non-custom system, no outdoor
        ' master, or no selected indoor model.
        If _activeSystem Is Nothing Then Return rtn
        If Not _activeSystem.IsCustom Then Return rtn

        Dim _outdoorUnit As FixedOutdoorUnit = _activeSystem.GetSystemOuMaster

        If _outdoorUnit Is Nothing Then Return rtn

        Dim _indoorUnit As FixedIndoorUnit = GetSelectModel()

        If _indoorUnit Is Nothing Then Return rtn

        Dim _ou_key As Integer = _outdoorUnit.Key
        Dim _iu_key As Integer = _indoorUnit.Key

        Dim _detailData As FixedDatas.LCDetailData = Nothing


        ' The combos change only when GetLCDetailData reports success; if it fails they are left
        ' as they are and the method still returns True.
        If _activeSystem.GetLCDetailData(_detailData, _ou_key, _iu_key) Then
            Dim _wiredRmc As Integer = _detailData.WiredRC
            Dim _wirelessRmcSender As Integer = _detailData.WirelessSender
            Dim _wirelessRmcReceiver As Integer = _detailData.WirelessReceiver
            Dim _iuOption1 As Integer = _detailData.PanelKey

            Dim _rc As FixedRemoteController = Nothing
            Dim _srsc As FixedRemoteController = Nothing
            Dim _sc As FixedRemoteController = Nothing
            Dim _cp As FixedIndoorUnit_Option = Nothing

            ' A key missing from its table leaves the matching variable Nothing, which sends the
            ' code below to the fallback selection.
            If FixedDatas.RemoteControllers.Contains(_wiredRmc) Then _rc = FixedDatas.RemoteControllers(_wiredRmc)
            If FixedDatas.RemoteControllers.Contains(_wirelessRmcSender) Then _srsc = FixedDatas.RemoteControllers(_wirelessRmcSender)
            If FixedDatas.RemoteControllers.Contains(_wirelessRmcReceiver) Then _sc = FixedDatas.RemoteControllers(_wirelessRmcReceiver)

            If FixedDatas.IndoorUnit_Options.Contains(_iuOption1) Then _cp =
                FixedDatas.IndoorUnit_Options(_iuOption1)


            ' A wireless system shows the receiver model and a wired system shows the wired
            ' controller model in the same header combo.
            If _activeSystem.LC_UseWireless Then
                If Not (_sc Is Nothing) Then
                    Me._rmHeaderC1Combo.Text = _sc.ModelNumber
                Else
                    ' Fallback when no model was found: select the first entry if the list has
                    ' any, otherwise use -1 to clear the selection.
                    If Me._rmHeaderC1Combo.ListCount > 0 Then
                        Me._rmHeaderC1Combo.SelectedIndex = 0
                    Else
                        Me._rmHeaderC1Combo.SelectedIndex = -1
                    End If
                End If
            Else
                If Not (_rc Is Nothing) Then
                    Me._rmHeaderC1Combo.Text = _rc.ModelNumber
                Else
                    If Me._rmHeaderC1Combo.ListCount > 0 Then
                        Me._rmHeaderC1Combo.SelectedIndex = 0
                    Else
                        Me._rmHeaderC1Combo.SelectedIndex = -1
                    End If
                End If
            End If

            ' The panel choice is set whether the system is wireless or wired, with the same
            ' first-entry-or-clear fallback.
            If Not (_cp Is Nothing) Then
                Me._panelComboBox.Text = _cp.ModelNumber
            Else
                If Me._panelComboBox.Items.Count > 0 Then
                    Me._panelComboBox.SelectedIndex = 0
                Else
                    Me._panelComboBox.SelectedIndex = -1
                End If
            End If

        End If

        rtn = True

        Return rtn

    End Function

    ''' <summary>
    ''' Reads _useWireless, _isWirelessWall and the three stored controllers, so those fields must
    ''' be set before calling. Wireless wall shows the sender, other wireless setups show the
    ''' receiver, and wired setups show the wired controller.
    ''' </summary>
    Private Sub ForceSetCustomOptions()
        If _useWireless Then
            If _isWirelessWall Then
                If Not (_setWirelessSender Is Nothing) Then
                    Me._rmHeaderC1Combo.Text = _setWirelessSender.ModelNumber
                Else
                    If Me._rmHeaderC1Combo.ListCount > 0 Then
                        Me._rmHeaderC1Combo.SelectedIndex = 0
                    Else
                        Me._rmHeaderC1Combo.SelectedIndex = -1
                    End If
                End If
            Else
                If Not (_setWirelessReciver Is Nothing) Then
                    Me._rmHeaderC1Combo.Text = _setWirelessReciver.ModelNumber
                Else
                    If Me._rmHeaderC1Combo.ListCount > 0 Then
                        Me._rmHeaderC1Combo.SelectedIndex = 0
                    Else
                        Me._rmHeaderC1Combo.SelectedIndex = -1
                    End If
                End If
            End If
        Else
            If Not (_setWiredRmc Is Nothing) Then
                Me._rmHeaderC1Combo.Text = _setWiredRmc.ModelNumber
            Else
                If Me._rmHeaderC1Combo.ListCount > 0 Then
                    Me._rmHeaderC1Combo.SelectedIndex = 0
                Else
                    Me._rmHeaderC1Combo.SelectedIndex = -1
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Holds one unit's group mode, group name, first and second remote controllers, schedule
    ''' timer, wireless controller, and which controller owns the timer and the wireless link.
    ''' </summary>
    Private Class unitStates
        Friend Property GroupCtrl As GroupControlStats = GroupControlStats.Individual
        Friend Property GroupName As String = String.Empty
        Friend Property Rmc1st As FixedRemoteController = Nothing
        Friend Property Rmc2nd As FixedRemoteController = Nothing
        Friend Property ScTimer As FixedCentralController = Nothing
        Friend Property Wireless As FixedRemoteController = Nothing
        Friend Property Rmc1stState As RemoconState = RemoconState.none
        Friend Property Rmc2ndState As RemoconState = RemoconState.none
        Friend Property TimerOwner As TimerWirelessOwner = TimerWirelessOwner.none
        Friend Property WirelessOwner As TimerWirelessOwner = TimerWirelessOwner.none

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Copies every property from item; item must not be Nothing. Reference-typed properties
        ''' end up shared with item.
        ''' </summary>
        Public Sub import(ByVal item As unitStates)
            Me.GroupCtrl = item.GroupCtrl
            Me.GroupName = item.GroupName
            Me.Rmc1st = item.Rmc1st
            Me.Rmc2nd = item.Rmc2nd
            Me.ScTimer = item.ScTimer
            Me.Wireless = item.Wireless
            Me.Rmc1stState = item.Rmc1stState
            Me.Rmc2ndState = item.Rmc2ndState
            Me.TimerOwner = item.TimerOwner
            Me.WirelessOwner = item.WirelessOwner
        End Sub
    End Class

#End Region

    ''' <summary>
    ''' Column numbers for model, description and quantity start at 1.
    ''' </summary>
    Private Enum AccCols As Integer
        Model = 1
        Descript = 2
        Qty = 3
    End Enum

    Private Enum ComboItemTypes As Integer
        None = 0
        RemoteController = 1
        ScheduleTimer = 2
        CeilingPanel = 3
        WirelessSender = 4
        ''' <summary>
        ''' With no explicit value, LocationList takes 5, one more than WirelessSender.
        ''' </summary>
        LocationList
    End Enum

    ''' <summary>
    ''' Tells whether a unit uses its own first or second remote, or refers to the group head's
    ''' first or second remote or the follower's second one.
    ''' </summary>
    Private Enum RemoconState As Integer
        none = 0
        My1st = 1
        My2nd = 2
        ReferGrpHead1st = 3
        ReferGrpHead2nd = 4
        ReferGrpFollow2nd = 5
    End Enum

    ''' <summary>
    ''' Uses the same numbering as RemoconState, so values 1 to 5 name the same kind of controller
    ''' in both enums.
    ''' </summary>
    Private Enum TimerWirelessOwner As Integer
        none = 0
        My1stRmc = 1
        My2ndRmc = 2
        GrpHead1stRmc = 3
        GrpHead2ndRmc = 4
        GrpFollow2ndRmc = 5
    End Enum

    Private Structure uType
        Public VRF As Boolean
        Public LC As Boolean
        Public RAC As Boolean
        Public IMS As Boolean
        Public FlexAIR As Boolean
        Public LargePAC As Boolean
    End Structure

End Class
