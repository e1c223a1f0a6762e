' Wraps one fixed indoor/outdoor combination record and copies its series, unit class, split type
' and unit keys into fields when constructed. The constructor also asks the outdoor unit which of
' the four split layouts it supports and caches one flag per layout, plus a list of the supported
' ones; IsUsableLCType answers from those flags. The remote-controller properties look up keys
' from the detail in the shared FixedDatas.RemoteControllers table. The detail must not be Nothing
' at construction, because the constructor reads it directly.
Imports ST.SystemDrawing
Imports VALVIRIO.SystemDrawing.Model.FixedDatas


Public Class CustomIdu
Private _detail As FixedLCDetail_JP = Nothing '確定したデータ

Private _unitClassKey As FixedDatas.UnitClassKeys = FixedDatas.UnitClassKeys.none
Private _unitClass As Integer = 0
Private _series As Integer = 0

Private _dataManeger As Object = Nothing

Private _usableSingle As Boolean = False
Private _usableTwin As Boolean = False
Private _usableTriple As Boolean = False
Private _usableDoubleTwin As Boolean = False
Private _usableSplitTypes As List(Of GlobalModule.LCType) = Nothing
Private _outdoorKey As Integer = 0
Private _indoorKey As Integer = 0
Private _splitType As GlobalModule.LCType = GlobalModule.LCType.none
''' <summary>
''' Set to a new Guid in each constructor call, so two instances built from the same detail still
''' have different keys.
''' </summary>
Private _uniqKey As Guid

Public ReadOnly Property SplitType As GlobalModule.LCType
Get
  Return _splitType
End Get
End Property

Public ReadOnly Property UniqKey As Guid
Get
  Return _uniqKey
End Get
End Property

Public ReadOnly Property Series As Integer
Get
  Return _series
End Get
End Property

Public ReadOnly Property Detail As FixedLCDetail_JP
Get
  Return _detail
End Get
End Property


Public ReadOnly Property OutdoorUnitKey As Integer
Get
  Return _outdoorKey
End Get
End Property

Public ReadOnly Property IndoorUnitKey As Integer
Get
  Return _indoorKey
End Get
End Property

''' <summary>
''' Reads through _detail with no Nothing check, unlike the remote-controller properties below.
''' </summary>
Public ReadOnly Property OutdoorUnit As FixedOutdoorUnit
Get
  Return _detail.OutdoorUnit
End Get
End Property

Public ReadOnly Property IndoorUnit As FixedIndoorUnit
Get
  Return _detail.IndoorUnit
End Get
End Property

Public ReadOnly Property UnitClassKey As FixedDatas.UnitClassKeys
Get
  Return _unitClassKey
End Get
End Property

Public ReadOnly Property UnitClass As Integer
Get
  Return _unitClass
End Get
End Property

Public ReadOnly Property UsableSingle As Boolean
Get
  Return _usableSingle
End Get
End Property

Public ReadOnly Property UsableTwin As Boolean
Get
  Return _usableTwin
End Get
End Property

Public ReadOnly Property UsableTriple As Boolean
Get
  Return _usableTriple
End Get
End Property

Public ReadOnly Property UsableDoubleTwin As Boolean
Get
  Return _usableDoubleTwin
End Get
End Property

Public ReadOnly Property UsableSplitTypes As List(Of GlobalModule.LCType)
Get
  Return _usableSplitTypes
End Get
End Property

''' <summary>
''' Returns the flag cached by the constructor for the four split layouts. Any other value,
''' including none, gives False. For example, SplitTriple gives False when the outdoor unit rejected
''' SplitTriple at construction.
''' </summary>
Public Function IsUsableLCType(chkType As GlobalModule.LCType) As Boolean
Dim retFlag As Boolean = False
Select Case chkType
  Case GlobalModule.LCType.SplitSingle
    retFlag = UsableSingle
  Case GlobalModule.LCType.SplitTwin
    retFlag = UsableTwin
  Case GlobalModule.LCType.SplitTriple
    retFlag = UsableTriple
  Case GlobalModule.LCType.SplitDoubleTwin
    retFlag = UsableDoubleTwin
  Case Else
    retFlag = False
End Select
Return retFlag
End Function

''' <summary>
''' Filters by key and, when forceHideflag is True (the default), also drops entries whose HideFlag
''' is set. Returns the first match, or Nothing if no entry remains.
''' </summary>
Private Function GetFixedRemoteController(key As Integer, Optional forceHideflag As Boolean = True) As FixedRemoteController
Dim retRmc As IEnumerable(Of FixedRemoteController) = From rowRmc As FixedRemoteController In FixedDatas.RemoteControllers
                                                      Where rowRmc.Key = key
If forceHideflag Then
  retRmc = From rmc As FixedRemoteController In retRmc
           Where rmc.HideFlag = False
End If
Return retRmc.FirstOrDefault()
End Function

''' <summary>
''' Gives Nothing when there is no detail. Every lookup in this class passes False, so hidden
''' controllers are still returned.
''' </summary>
Public ReadOnly Property GetRMCWirelessSender As FixedRemoteController
Get
  If Me.Detail Is Nothing Then
    Return Nothing
  Else
    Return GetFixedRemoteController(Me.Detail.WirelessSender, False)
  End If
End Get
End Property

Public ReadOnly Property GetRMCWirelessReceiver As FixedRemoteController
Get
  If Me.Detail Is Nothing Then
    Return Nothing
  Else
    Return GetFixedRemoteController(Me.Detail.WirelessReceiver, False)
  End If
End Get
End Property

Public ReadOnly Property GetRMCWired As FixedRemoteController
Get
  If Me.Detail Is Nothing Then
    Return Nothing
  Else
    Return GetFixedRemoteController(Me.Detail.WiredRC, False)
  End If
End Get
End Property

Public Sub New(dataManeger As Object, detail As FixedLCDetail_JP)
_dataManeger = dataManeger
_detail = detail
_series = _detail.OuSeries
_unitClass = _detail.UnitClass
' Converting an Integer to an enum does not check the value, so a unit class with no matching
' member is kept as that number.
_unitClassKey = CType(_unitClass, FixedDatas.UnitClassKeys)
_uniqKey = Guid.NewGuid()
_splitType = detail.SplitType
_outdoorKey = _detail.OutdoorKey
_indoorKey = _detail.IndoorKey

' OutdoorUnit reads _detail, so these calls depend on _detail being assigned above.
_usableSingle = OutdoorUnit.IsUsableLCType(GlobalModule.LCType.SplitSingle)
_usableTwin = OutdoorUnit.IsUsableLCType(GlobalModule.LCType.SplitTwin)
_usableTriple = OutdoorUnit.IsUsableLCType(GlobalModule.LCType.SplitTriple)
_usableDoubleTwin = OutdoorUnit.IsUsableLCType(GlobalModule.LCType.SplitDoubleTwin)

' Built in the fixed order Single, Twin, Triple, DoubleTwin. For example, an outdoor unit that
' supports only single and twin gives {SplitSingle, SplitTwin}; one that supports none gives an
' empty list. UsableSplitTypes returns this same list object, so a caller that changes the list
' changes this instance.
_usableSplitTypes = New List(Of GlobalModule.LCType)()
If _usableSingle Then
  _usableSplitTypes.Add(GlobalModule.LCType.SplitSingle)
End If
If _usableTwin Then
  _usableSplitTypes.Add(GlobalModule.LCType.SplitTwin)
End If
If _usableTriple Then
  _usableSplitTypes.Add(GlobalModule.LCType.SplitTriple)
End If
If _usableDoubleTwin Then
  _usableSplitTypes.Add(GlobalModule.LCType.SplitDoubleTwin)
End If

End Sub

End Class
