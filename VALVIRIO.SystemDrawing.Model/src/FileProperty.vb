' Declares constants, per-instance state and designer controls for a dialog class derived from
' DialogBaseBase, and contains no logic of its own. Because the class is Partial, each private
' field here is reachable by all members of the class, so the dictionaries, lists and flags act as
' state shared among them.
#Region "Imports"

Imports Belnedex.Wnd
Imports VALVIRIO.Common

#End Region

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FileProperty
    Inherits DialogBaseBase

#Region "Constructor"

#End Region

#Region "Constants"

    Private Const constUiId As String = "ID_0001"
    Private Const roomGridFixedRow As Integer = 2

#End Region

#Region "Member"

    Private _allFreshDivision As FixedSystemDivision
    Private _hAmbient As Boolean
    Private _hAmbientDivision As FixedSystemDivision
    ''' <summary>
    ''' These CellStyle fields are Nothing until assigned, so they must be set before they are
    ''' applied to grid cells.
    ''' </summary>
    Private colCoolingWB As C1.Win.C1FlexGrid.CellStyle
    Private colCoolingDB As C1.Win.C1FlexGrid.CellStyle
    Private colHeatingDB As C1.Win.C1FlexGrid.CellStyle
    ''' <summary>
    ''' Uses the default string comparer, so key lookups are case-sensitive.
    ''' </summary>
    Private _secondRegions As Dictionary(Of String, GlobalModule.SecondRegionKeys)
    Private _roomStrKey As Dictionary(Of RoomCols, String)
    ''' <summary>
    ''' Holds DialogResult.None until it is assigned.
    ''' </summary>
    Private result As System.Windows.Forms.DialogResult
    Private _SelectedSystemDivision As FixedSystemDivision
    Private _activeSystem As TubingSystem
    Private _save60HzLocation As Point
    Private _radioButtonList As List(Of RadioButton)
    Private befElevationText As String
    Private _normalTempLabels As List(Of Label)
    Private _afaTempLabels As List(Of Label)
    ''' <summary>
    ''' These three dictionaries are keyed by Room instances, so lookups follow Room's equality, and
    ''' calling Add with a Room that is already present throws.
    ''' </summary>
    Private _tabChangedRoomCool As Dictionary(Of Room, Decimal)
    Private _tabChangedRoomSens As Dictionary(Of Room, Decimal)
    Private _tabChangedRoomHeat As Dictionary(Of Room, Decimal)
    Private _addMltSeries As List(Of Object)

#End Region

#Region "Property"
    ''' <summary>
    ''' These flags start as False when the dialog is constructed.
    ''' </summary>
    Private _ChangedLC As Boolean
    Private _ChangedIMS As Boolean
    Private _RemovedIMS As Boolean
#End Region

#Region "Method"

#Region "Designer Code"
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents fields let Handles clauses bind to these controls, and assigning a new control to
    ''' a field moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents _tempCtrlCombo As ComboBox
    Friend WithEvents _showGraphButton As Button
    Friend WithEvents _r32AccGroup As GroupBox
    Friend WithEvents Label31 As Label
    Friend WithEvents _batteryKitCheck As CheckBox
    Friend WithEvents _leakDetectorCheck As CheckBox
    Friend WithEvents _foldTempCheckBox As CheckBox
    Friend WithEvents _roomImpExpGroupBox As GroupBox
    Friend WithEvents _legCompLabel As Label
    Friend WithEvents _legEN378Check As CheckBox
    Friend WithEvents _legEN378ToxCheck As CheckBox
    Friend WithEvents _legICECheck As CheckBox
    Friend WithEvents _ahuGroupBox As GroupBox
    Friend WithEvents _ahuRequireHeatingUnitLabel As Label
    Friend WithEvents _ahuRequireHeatingLabel As Label
    Friend WithEvents _ahuRequireHeatingNumeric As NumericUpDown
    Friend WithEvents _ahuTevaLabel As Label
    Friend WithEvents _ahuRequireCoolingUnitLabel As Label
    Friend WithEvents _ahuRequireCoolingLabel As Label
    Friend WithEvents _ahuRequireCoolingNumeric As NumericUpDown
    Friend WithEvents _tevaNumeric As NumericUpDown
    Friend WithEvents _ahuTevaUnitLabel As Label
    Friend WithEvents _renewalModeCheckBox_2 As CheckBox
    Friend WithEvents _renewalModeCheckBox_4 As CheckBox
    Friend WithEvents _renewalModeCheckBox_3 As CheckBox
    Friend WithEvents _corrIUCapaCheck_forCME As CheckBox
#End Region

#End Region

End Class
