' Works out capacity limits for central controllers and draws warning icons on controllers that
' have control errors. A limit is tightened when older equipment (non-zero AgeNumber) sits on the
' same lines. GetCentralControllerLimitedValue picks a shared GetCentralControllerLimited function
' by CheckParamType. Those functions call the old-type count and all-new helpers, which walk the
' tubing systems bound to a controller and the "Ventilators" system by group key. They then read a
' row of FixedDatas.ControllerLimits keyed by that count, with row 0 as the all-new default.
' drawWarning reads _tubingSystem.ErrorLists and rebuilds the page's front shapes from it, so it
' shows only errors already in that list.
Imports VALVIRIO.SystemDrawing.PlugIn
Imports Belnedex.DrawingObjects
Imports System.Windows.Forms
Partial Public Class TubingSystemErrorCheck

#Region "Member"

#End Region

#Region "Draw WarningIcon"

    ''' <summary>
    ''' Draw warning icon
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub drawWarning()

        'Clear ViewFrontShapes
        _tubingSystem.SdoPage.ViewFrontShapes.Clear()

        'Add Error Information
        For Each de As ErrorListItem In _tubingSystem.ErrorLists
            ' Only Control-type errors get icons. The front shapes were cleared just above, so
            ' icons from an earlier call are replaced rather than stacked.
            If de.ErrorTypeKey = ErrorListTypeKeys.Control Then
                ' RelatedObjects may hold controller images or plain image shapes. Any other
                ' object is skipped by the Continue For below.
                For Each obj In de.RelatedObjects
                    'Add Error Icon Key and relaedObjectKey
                    Dim info As New ErrorIconInformation
                    ' Every icon uses the same "exclamation" image from the document's image
                    ' manager.
                    Dim warnImg As Image = _tubingSystem.Document.ImageManager.GetImage("exclamation")
                    Dim iconPoint As SdoPoint
                    Dim iconSize As SdoSize
                    Dim imgSize As Integer
                    ' For a controller image, the icon point is the bottom-right corner (X2, Y2)
                    ' of its shape. The size factor 5 gives a 50 by 50 icon.
                    If TypeOf (obj) Is CentralControllerImage Then
                        'CCI
                        Dim cci As CentralControllerImage = DirectCast(obj, CentralControllerImage)
                        info.centralControlImageKey = cci.Key
                        info.sdoImageShapeKey = cci.ImageShape.Key
                        ' With the CenterMiddle pin set later, the icon's centre sits on the
                        ' shape's corner and overlaps it by half.
                        iconPoint = New SdoPoint(cci.ImageShape.RectRegion.X2, cci.ImageShape.RectRegion.Y2)
                        imgSize = 5
                    ElseIf TypeOf (obj) Is SdoImageShape Then
                        ' A plain image shape has no controller key, so centralControlImageKey is
                        ' left Nothing in the tag.
                        Dim sdoImage As SdoImageShape = DirectCast(obj, SdoImageShape)
                        info.centralControlImageKey = Nothing
                        info.sdoImageShapeKey = sdoImage.Key
                        Dim nOffset As Integer = 50
                        ' The point is pulled 50 units in from the bottom-right corner. For
                        ' example, X2=400 and Y2=300 centre the 100 by 100 icon at (350, 250).
                        iconPoint = New SdoPoint(sdoImage.RectRegion.X2 - nOffset, sdoImage.RectRegion.Y2 - nOffset)
                        imgSize = 10
                    Else
                        Continue For
                    End If

                    ' Side length is ten times the factor: 5 gives 50 for controllers and 10 gives
                    ' 100 for plain image shapes.
                    iconSize = New SdoSize(10 * imgSize, 10 * imgSize)
                    Dim warnIcon As SdoImageShape = _tubingSystem.SdoPage.ViewFrontShapes.AddImage(iconPoint, iconSize, warnImg, -1)
                    ' Pinning at CenterMiddle makes iconPoint the icon's centre rather than its
                    ' top-left corner.
                    warnIcon.PinType = SdoShapePinTypes.CenterMiddle
                    ' The ErrorIconInformation tag lets code that handles the icon find the
                    ' controller key and image shape key it stands for.
                    warnIcon.Tag = info
                    ' Refresh runs after the pin and tag are set, so the icon is redrawn in its
                    ' final place.
                    warnIcon.Refresh()
                Next
            End If
        Next


    End Sub

#End Region

#Region "GetAgeNumber"

#Region "GetCentralControllerLimitedValue"

    ''' <summary>
    ''' Get Central COntroller Limited Value
    ''' </summary>
    ''' <param name="type"></param>
    ''' <param name="obj"></param>
    ''' <param name="obj2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCentralControllerLimitedValue(ByVal type As CheckParamType, ByVal obj As Object, Optional obj2 As Object = Nothing, Optional ByVal line2 As Boolean = False) As Integer
        ' Stays 0 when the type has no case or when TryCast fails, so a mismatched obj yields 0
        ' rather than an error.
        Dim value As Integer = 0
        Select Case type
            ' The single-controller cases cast obj to CentralControllerImage. line2 is passed on
            ' so the callee uses the controller's second-line group setting.
            Case CheckParamType.InUnitsByLine
                'obj is cci, obj2 is nothing
                Dim cci As CentralControllerImage = TryCast(obj, CentralControllerImage)
                If Not IsNothing(cci) Then
                    value = GetCentralControllerLimitedInUnitsByLine(_tubingSystem.Document, cci, line2)
                End If
            Case CheckParamType.OutUnitsByLine
                'obj is cci, obj2 is nothing
                Dim cci As CentralControllerImage = TryCast(obj, CentralControllerImage)
                If Not IsNothing(cci) Then
                    value = GetCentralControllerLimitedOutUnitsByLine(_tubingSystem.Document, cci, line2)
                End If
            Case CheckParamType.RelayIFMax
                'obj is cci, obj2 is nothing
                Dim cci As CentralControllerImage = TryCast(obj, CentralControllerImage)
                If Not IsNothing(cci) Then
                    value = GetCentralControllerLimitedRelayIFMax(_tubingSystem.Document, cci, line2)
                End If
            Case CheckParamType.TotalMaxPerLine
                'obj is cci, obj2 is nothing
                Dim cci As CentralControllerImage = TryCast(obj, CentralControllerImage)
                If Not IsNothing(cci) Then
                    value = GetCentralControllerLimitedTotalMaxPerLine(_tubingSystem.Document, cci, line2)
                End If
            ' This case calls the list overload, so obj must be a List(Of CentralControllerImage),
            ' not a single image.
            Case CheckParamType.TotalMaxPerLineList
                'obj is cciList, obj2 is nothing
                Dim ccList As List(Of CentralControllerImage) = TryCast(obj, List(Of CentralControllerImage))
                If Not IsNothing(ccList) Then
                    value = GetCentralControllerLimitedTotalMaxPerLine(_tubingSystem.Document, ccList, line2)
                End If
            ' obj2 is optional here. When it is not a controller image, cci is Nothing and the
            ' limit is judged from the outdoor unit's own tubing system only.
            Case CheckParamType.UvIDU_bySystem
                Dim ou As OutdoorUnit = TryCast(obj, OutdoorUnit)
                Dim cci As CentralControllerImage = TryCast(obj2, CentralControllerImage)
                If Not IsNothing(ou) Then
                    value = GetCentralControllerLimitedUvIDU_bySystem(_tubingSystem.Document, ou, line2, cci)
                End If
            ' vnList may be Nothing; the callee checks for that. line2 plays no part in this case.
            Case CheckParamType.GroupByAB
                Dim iuList As List(Of IndoorUnit) = TryCast(obj, List(Of IndoorUnit))
                Dim vnList As List(Of Ventilator) = TryCast(obj2, List(Of Ventilator))
                If Not IsNothing(iuList) Then
                    value = GetCentralControllerLimitedGroupByAB(_tubingSystem.Document, iuList, vnList)
                End If
        End Select

        Return value
    End Function

#End Region

#Region "GetOldTypeCount belong CentralController"

    ''' <summary>
    ''' GetOldOutdoorUnitCount belong CentralController
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="cci"></param>
    ''' <param name="line2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetOldTypeOutdoorUnitCountBelongCentralController(ByVal document As Document, ByVal cci As CentralControllerImage, ByVal line2 As Boolean) As Integer
        Dim count As Integer = 0
        ' A missing or empty TubingSystems collection gives 0 before any controller lookup is
        ' done.
        If document Is Nothing OrElse document.TubingSystems Is Nothing OrElse document.TubingSystems.Count <= 0 Then
            Return count
        End If
        ' Tubing system keys come from CentralControl for the chosen line. Keys not in the
        ' document are skipped below.
        Dim tubingSystemKeys As List(Of Integer) = CentralControl.GetTubingSystemKeysBelongCentralControl(cci, line2)
        For Each tubingSystemKey As Integer In tubingSystemKeys
            If document.TubingSystems.Contains(tubingSystemKey) Then

                ' Counts one per tubing system whose master outdoor unit is old, not one per
                ' outdoor unit.
                Dim ou As FixedOutdoorUnit = document.TubingSystems(tubingSystemKey).GetSystemOuMaster
                If Not IsNothing(ou) AndAlso ou.AgeNumber <> 0 Then
                    count += 1
                End If
            End If
        Next
        'For Ventilator
        Dim ventilatorSystem As TubingSystem = document.TubingSystems.ItemOfText("Ventilators")
        ' Ventilators live in a tubing system found by the text "Ventilators". Without it, only
        ' the tubing-system count is returned.
        If ventilatorSystem IsNot Nothing Then
            Dim cciGroupKey As Integer = -999
            If line2 Then
                If cci.GroupKeyLineSetting.HasValue Then
                    If cci.GroupKeyLineSetting.HasValue Then
                        cciGroupKey = cci.GroupKeyLineSetting.Value
                    End If
                End If
            Else
                cciGroupKey = cci.GroupKey
            End If

            If cciGroupKey <> -999 Then
                Dim ventilatorKeys As List(Of Integer) = CentralControl.GetVentilatorKeyListBelongCentralController(cciGroupKey)
                For Each ventilatorKey As Integer In ventilatorKeys
                    If ventilatorSystem.Ventilators.Contains(ventilatorKey) Then
                        Dim ventilator As Ventilator = ventilatorSystem.Ventilators(ventilatorKey)
                        ' Each ventilator whose master is old adds one. For example, two systems
                        ' with old masters plus one old ventilator give 3.
                        If Not IsNothing(ventilator.Master) AndAlso ventilator.Master.AgeNumber <> 0 Then
                            count += 1
                        End If
                    End If
                Next
            End If
        End If
        Return count
    End Function

    ''' <summary>
    ''' Get Old IndoorUnit count belong to CentralController
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="cci"></param>
    ''' <param name="line2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetOldTypeIndoorUnitCountBelongCentralController(ByVal document As Document, ByVal cci As CentralControllerImage,
                                                                       ByVal line2 As Boolean) As Integer
        Dim count As Integer = 0
        If document Is Nothing OrElse document.TubingSystems Is Nothing OrElse document.TubingSystems.Count <= 0 Then
            Return count
        End If
        Dim tubingSystemKeys As List(Of Integer) = CentralControl.GetTubingSystemKeysBelongCentralControl(cci, line2)
        For Each tubingSystemKey As Integer In tubingSystemKeys
            If document.TubingSystems.Contains(tubingSystemKey) Then
                Dim ts As TubingSystem = document.TubingSystems(tubingSystemKey)
                Dim systemDivision As FixedSystemDivision = ts.SystemDivision
                ' Unlike the outdoor count, every old indoor unit in each bound system adds one.
                For Each iu As IndoorUnit In ts.IndoorUnits
                    If iu.Master IsNot Nothing AndAlso iu.Master.AgeNumber <> 0 Then
                        count += 1
                    End If
                Next
            End If
        Next

        'For Ventilator
        Dim ventilatorSystem As TubingSystem = document.TubingSystems.ItemOfText("Ventilators")
        ' The OrElse guard ensures GroupKeyLineSetting has a value whenever line2 is True. Since
        ' If() evaluates only the chosen branch, .Value below is read only then.
        If ventilatorSystem IsNot Nothing AndAlso (Not line2 OrElse cci.GroupKeyLineSetting.HasValue) Then
            Dim ventilatorKeys As List(Of Integer) = CentralControl.GetVentilatorKeyListBelongCentralController(If(line2, cci.GroupKeyLineSetting.Value, cci.GroupKey))
            For Each ventilatorKey As Integer In ventilatorKeys
                If ventilatorSystem.Ventilators.Contains(ventilatorKey) Then
                    Dim ventilator As Ventilator = ventilatorSystem.Ventilators(ventilatorKey)
                    ' Old ventilator masters add to this count as well, so one old ventilator
                    ' raises both the outdoor and indoor counts.
                    If Not IsNothing(ventilator.Master) AndAlso ventilator.Master.AgeNumber <> 0 Then
                        count += 1
                    End If
                End If
            Next
        End If

        Return count
    End Function

    ''' <summary>
    ''' Get old type RemoteController belong to CentralController
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="cci"></param>
    ''' <param name="line2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetOldTypeRemoteControllerCountBelongCentralController(ByVal document As Document,
                                                                              ByVal cci As CentralControllerImage,
                                                                              ByVal line2 As Boolean) As Integer
        Dim count As Integer = 0
        If document Is Nothing OrElse document.TubingSystems Is Nothing OrElse document.TubingSystems.Count <= 0 Then
            Return count
        End If
        Dim tubingSystemKeys As List(Of Integer) = CentralControl.GetTubingSystemKeysBelongCentralControl(cci, line2)
        For Each tubingSystemKey As Integer In tubingSystemKeys
            If document.TubingSystems.Contains(tubingSystemKey) Then
                Dim ts As TubingSystem = document.TubingSystems(tubingSystemKey)
                Dim systemDivision As FixedSystemDivision = ts.SystemDivision
                For Each iu As IndoorUnit In ts.IndoorUnits
                    ' Counts every old remote controller on every indoor unit of the bound
                    ' systems, not the units themselves.
                    For Each rc As FixedRemoteController In iu.RemoteControllers
                        If rc.AgeNumber <> 0 Then
                            count += 1
                        End If
                    Next
                Next
            End If
        Next
        'For Ventilator
        Dim ventilatorSystem As TubingSystem = document.TubingSystems.ItemOfText("Ventilators")
        If ventilatorSystem IsNot Nothing AndAlso (Not line2 OrElse cci.GroupKeyLineSetting.HasValue) Then
            ' Ventilators are looked up by the line 2 group key when line2 is True, as in the
            ' outdoor and indoor counts.
            Dim ventilatorKeys As List(Of Integer) = CentralControl.GetVentilatorKeyListBelongCentralController(If(line2, cci.GroupKeyLineSetting.Value, cci.GroupKey))
            For Each ventilatorKey As Integer In ventilatorKeys
                If ventilatorSystem.Ventilators.Contains(ventilatorKey) Then
                    Dim ventilator As Ventilator = ventilatorSystem.Ventilators(ventilatorKey)
                    ' Remote controllers on ventilators in the controller's group are added to the
                    ' same total.
                    For Each rc As FixedRemoteController In ventilator.RemoteControllers
                        If rc.AgeNumber <> 0 Then
                            count += 1
                        End If
                    Next
                End If
            Next
        End If

        Return count
    End Function

    ''' <param name="cci"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetOldTypeCentralControllerCountBelongCentralController(ByVal cci As CentralControllerImage) As Integer
        Return CentralControl.GetOldCentralControllerCount(cci.GroupKey)
    End Function

    ''' <summary>
    ''' Is CentralController list all new Type
    ''' </summary>
    ''' <param name="cciList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsCentralControllerListAllNewType(ByVal cciList As List(Of CentralControllerImage)) As Boolean
        ' An empty list counts as all new and returns True.
        Dim result As Boolean = True
        For Each cci As CentralControllerImage In cciList
            ' Stops at the first controller whose master reports an old age number.
            If cci.Master.IsOldAgeNumber Then
                result = False
                Exit For
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Get Old type IndoorUnit count in tubing system
    ''' </summary>
    ''' <param name="ts"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetOldTypeIndoorUnitCountInTubingSystem(ByVal ts As TubingSystem) As Integer
        ' Counts only indoor unit masters in the one system. Remote controllers and ventilators
        ' are not included.
        Dim count As Integer = 0
        Dim systemDivision As FixedSystemDivision = ts.SystemDivision
        For Each iu As IndoorUnit In ts.IndoorUnits
            If iu.Master IsNot Nothing AndAlso iu.Master.AgeNumber <> 0 Then
                count += 1
            End If
        Next
        Return count
    End Function

    ''' <summary>
    ''' Is the Units connect to OU is all new type(IDU、RemoteController、CentralController)
    ''' </summary>
    ''' <param name="ou"></param>
    ''' <param name="useGroupIU">是否只選用同群組的IU(設定值中GroupByAB=True時為True)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsUnitConnectOUAllNewType(ByVal ou As OutdoorUnit, Optional ByVal useGroupIU As Boolean = False) As Boolean
        ' A missing outdoor unit or tubing system counts as not all new.
        If IsNothing(ou) OrElse IsNothing(ou.TubingSystem) Then Return False
        'When is SigleUnit, Check OU
        If IsNothing(ou.Master) OrElse ou.Master.AgeNumber <> 0 Then Return False
        ' SetOutdoorUnits is read from index 1 to Count. Any missing or old member unit makes the
        ' result False.
        For i As Integer = 1 To ou.Master.SetOutdoorUnits.Count
            Dim singleunit As FixedOutdoorUnit = ou.Master.SetOutdoorUnits(i)
            If IsNothing(singleunit) OrElse singleunit.AgeNumber <> 0 Then Return False
        Next
        'Check IU
        For Each iu As IndoorUnit In ou.TubingSystem.IndoorUnits
            ' Each indoor unit and its remote controllers must be new.
            If Not IsIUAllNewType(iu) Then Return False
            '20170406 For GroupByAB
            If useGroupIU Then
                ' With useGroupIU, every indoor unit sharing the same GroupName in the document
                ' must also pass, even if it belongs to another system.
                For Each grpiu As IndoorUnit In iu.Document.IndoorUnitGroups.GetIndoorUnitList(iu.GroupName, 0)
                    If Not IsIUAllNewType(grpiu) Then Return False
                Next
            End If
        Next
        'Check Central Conntroller
        Dim cciList As List(Of CentralControllerImage) = CentralControl.GetCentralControllerListAttachedTubingSystem(ou.TubingSystem.Key, False)
        For Each cci As CentralControllerImage In cciList
            If cci.Master.IsOldAgeNumber Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Is IndoorUnit Remtote Controller All New Type
    ''' </summary>
    ''' <param name="iu"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsIUAllNewType(ByVal iu As IndoorUnit) As Boolean
        ' A missing indoor unit or master counts as not new, the same as an old one.
        If IsNothing(iu) OrElse IsNothing(iu.Master) OrElse iu.Master.AgeNumber <> 0 Then Return False
        For Each rc As FixedRemoteController In iu.RemoteControllers
            ' A Nothing entry in RemoteControllers also fails the check.
            If IsNothing(rc) OrElse rc.AgeNumber <> 0 Then Return False
        Next
        Return True
    End Function

#End Region

#Region "GetCentralControllerLimited... Functions"

    ''' <summary>
    ''' GetCentralControllerLimitedInUnitsByLine
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="cci"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCentralControllerLimitedInUnitsByLine(
        ByVal document As Document, ByVal cci As CentralControllerImage, Optional ByVal line2 As Boolean = False) As Integer
        ' An old-type controller keeps its own InUnitsByLine. Only a new-type controller is capped
        ' by the old outdoor units on its line.
        If cci.Master.AgeNumber <> 0 Then Return cci.Master.InUnitsByLine
        Dim ouCount As Integer = GetOldTypeOutdoorUnitCountBelongCentralController(document, cci, line2)
        If ouCount <= 0 Then
            Return cci.Master.InUnitsByLine
        Else
            ' The limit row is picked by the number of old outdoor-unit systems. With no such row,
            ' the catalogue value stands.
            Dim limit As FixedControllerLimit = FixedDatas.ControllerLimits.GetItem(ouCount, 0)
            Dim limitvalue As Integer = cci.Master.InUnitsByLine
            If Not IsNothing(limit) Then
                ' Takes the smaller value: catalogue 64 with row 32 gives 32, and catalogue 64
                ' with row 128 gives 64.
                limitvalue = System.Math.Min(limitvalue, limit.UhIDU_byBMSLine)
            End If

            Return limitvalue
        End If
    End Function

    ''' <summary>
    ''' GetCentralControllerLimitedOutUnitsByLine
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="cci"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCentralControllerLimitedOutUnitsByLine(ByVal document As Document, ByVal cci As CentralControllerImage, ByVal line2 As Boolean) As Integer
        If cci.Master.AgeNumber <> 0 Then Return cci.Master.OutUnitsByLine
        Dim ouCount As Integer = GetOldTypeOutdoorUnitCountBelongCentralController(document, cci, line2)
        If ouCount <= 0 Then
            Return cci.Master.OutUnitsByLine
        Else
            Dim limit As FixedControllerLimit = FixedDatas.ControllerLimits.GetItem(ouCount, 0)
            If IsNothing(limit) Then
                Return cci.Master.OutUnitsByLine
            Else
                ' Here the row's UhVRF_byBMSLine is returned as is, with no Min against the
                ' catalogue OutUnitsByLine.
                Return limit.UhVRF_byBMSLine
            End If
        End If

    End Function

    ''' <summary>
    ''' GetCentralControllerLimitedRelayIFMax
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="cci"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCentralControllerLimitedRelayIFMax(ByVal document As Document, ByVal cci As CentralControllerImage, ByVal line2 As Boolean) As Integer
        If cci.Master.AgeNumber <> 0 Then Return cci.Master.RelayIFmax
        Dim ouCount As Integer = GetOldTypeOutdoorUnitCountBelongCentralController(document, cci, line2)
        If ouCount <= 0 Then
            Return cci.Master.RelayIFmax
        Else
            Dim limit As FixedControllerLimit = FixedDatas.ControllerLimits.GetItem(ouCount, 0)
            If IsNothing(limit) Then
                Return cci.Master.RelayIFmax
            Else
                ' As with OutUnitsByLine, the row's RelayCount replaces the catalogue RelayIFmax
                ' outright.
                Return limit.RelayCount
            End If
        End If

    End Function

    ''' <summary>
    ''' GetCentralControllerLimitedTotalMaxPerLine
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="cci"></param>
    ''' <param name="line2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCentralControllerLimitedTotalMaxPerLine(ByVal document As Document, ByVal cci As CentralControllerImage, ByVal line2 As Boolean) As Integer
        ' An old-type controller always takes row 0's CCRemoteCount.
        ' FixedDatas.CentralControllers.TotalMaxPerLine is used if row 0 is missing.
        If cci.Master.AgeNumber <> 0 Then
            Dim limit As FixedControllerLimit = FixedDatas.ControllerLimits.GetItem(0, 0)
            If IsNothing(limit) Then
                Return FixedDatas.CentralControllers.TotalMaxPerLine
            Else
                Return limit.CCRemoteCount
            End If
        End If
        Dim ouCount As Integer = GetOldTypeOutdoorUnitCountBelongCentralController(document, cci, line2)
        ' A new controller with no old outdoor units also uses row 0.
        If ouCount <= 0 Then
            Dim limit As FixedControllerLimit = FixedDatas.ControllerLimits.GetItem(0, 0)
            If IsNothing(limit) Then
                Return FixedDatas.CentralControllers.TotalMaxPerLine
            Else
                Return limit.CCRemoteCount
            End If
        Else
            ' Otherwise the row equals the old-system count. For example, two old outdoor-unit
            ' systems read row 2's CCRemoteCount.
            Dim limit As FixedControllerLimit = FixedDatas.ControllerLimits.GetItem(ouCount, 0)
            If IsNothing(limit) Then
                Return FixedDatas.CentralControllers.TotalMaxPerLine
            Else
                Return limit.CCRemoteCount
            End If
        End If
    End Function

    ''' <summary>
    ''' GetCentralControllerLimitedTotalMaxPerLine
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="ccList"></param>
    ''' <param name="line2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCentralControllerLimitedTotalMaxPerLine(ByVal document As Document, ByVal ccList As List(Of CentralControllerImage), ByVal line2 As Boolean) As Integer
        'Check cclist if all is new type
        If Not IsCentralControllerListAllNewType(ccList) Then
            ' Any old controller in the list sends the whole list to row 0, the same row an
            ' all-new list gets.
            Dim limit As FixedControllerLimit = FixedDatas.ControllerLimits.GetItem(0, 0)
            If IsNothing(limit) Then
                Return FixedDatas.CentralControllers.TotalMaxPerLine
            Else
                Return limit.CCRemoteCount
            End If
        End If
        'Check Old type OU are exist
        For Each cci As CentralControllerImage In ccList
            ' The first controller with at least one old outdoor unit decides the result. Row 1 is
            ' used whatever the count, unlike the single-controller overload.
            Dim ouCount As Integer = GetOldTypeOutdoorUnitCountBelongCentralController(document, cci, line2)
            If ouCount >= 1 Then
                Dim limit As FixedControllerLimit = FixedDatas.ControllerLimits.GetItem(1, 0)
                If IsNothing(limit) Then
                    Return FixedDatas.CentralControllers.TotalMaxPerLine
                Else
                    Return limit.CCRemoteCount
                End If
            End If
        Next
        'When not exist, use default limit
        Dim deflimit As FixedControllerLimit = FixedDatas.ControllerLimits.GetItem(0, 0)
        ' Reached only when every controller is new and none has old outdoor units.
        If IsNothing(deflimit) Then
            Return FixedDatas.CentralControllers.TotalMaxPerLine
        Else
            Return deflimit.CCRemoteCount
        End If
    End Function

    ''' <summary>
    ''' GetCentralControllerLimitedUvIDU_bySystem
    ''' </summary>
    ''' <param name="document"></param>
    ''' <param name="ou"></param>
    ''' <param name="line2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCentralControllerLimitedUvIDU_bySystem(ByVal document As Document, ByVal ou As OutdoorUnit, ByVal line2 As Boolean, Optional ByVal cci As CentralControllerImage = Nothing) As Integer
        ' A missing outdoor unit or master gives 0.
        Dim limit As Integer = 0
        If ou Is Nothing OrElse ou.Master Is Nothing Then Return limit
        ' Starts from the outdoor master's MaxIndoorunits, which is returned whenever no old
        ' equipment is found.
        limit = ou.Master.MaxIndoorunits
        If IsNothing(cci) Then
            ' With no controller given, an old outdoor master goes straight to the row 1 lookup.
            If ou.Master.AgeNumber = 0 Then
                'If New Type OU is Exist, Use MaxIndoorunits.
                Dim allIsNew As Boolean = True
                For Each iu As IndoorUnit In ou.TubingSystem.IndoorUnits
                    If iu.Master IsNot Nothing AndAlso iu.Master.AgeNumber <> 0 Then
                        allIsNew = False
                    End If
                    For Each rc As FixedRemoteController In iu.RemoteControllers
                        If rc.AgeNumber <> 0 Then allIsNew = False
                    Next
                    ' Stops at the first indoor unit that has an old master or old remote
                    ' controller.
                    If allIsNew = False Then Exit For
                Next
                If allIsNew Then
                    Return limit
                End If
            End If
            ' If anything is old, row 1's OldIDUCount applies. For example, one old remote
            ' controller switches from MaxIndoorunits to that value.
            Dim deflimit As FixedControllerLimit = FixedDatas.ControllerLimits.GetItem(1, 0) 'Every system connect new limit
            If IsNothing(deflimit) Then
                Return limit
            Else
                Return deflimit.OldIDUCount
            End If
        Else
            'cci connection exist type is TypeC type
            If CentralControl.GetTCCLineAgeNumberBelongCentralControl(cci) <> 0 Then Return limit
            'IDU +remote control +controllerCount>=1
            Dim controllerCount As Integer = GetOldTypeOutdoorUnitCountBelongCentralController(document, cci, line2)
            ' controllerCount holds the old outdoor-unit system count. It is combined with the old
            ' indoor-unit and remote-controller counts over the controller's systems and
            ' ventilators.
            Dim iduCount As Integer = GetOldTypeIndoorUnitCountBelongCentralController(document, cci, line2)
            Dim rcCount As Integer = GetOldTypeRemoteControllerCountBelongCentralController(document, cci, line2)
            ' When all three counts are zero, the outdoor master's MaxIndoorunits is kept.
            If controllerCount <= 0 AndAlso iduCount <= 0 AndAlso rcCount <= 0 Then Return limit
            ' Any old item found through the controller switches to row 1's OldIDUCount, or
            ' MaxIndoorunits if row 1 is missing.
            Dim defLimit As FixedControllerLimit = FixedDatas.ControllerLimits.GetItem(1, 0) 'Every system connect new limit
            If IsNothing(defLimit) Then
                Return limit
            Else
                Return defLimit.OldIDUCount
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns row 1's GroupByAB as soon as any old item is found near the listed indoor units or
    ''' ventilators, and row 0's value otherwise. In either case 8 is returned when the row is
    ''' missing. Checks run per indoor unit in order: its master, old indoor units in its system,
    ''' outdoor masters, its own remote controllers, all remote controllers in the system, then
    ''' attached central controllers.
    ''' </summary>
    Public Shared Function GetCentralControllerLimitedGroupByAB(ByVal document As Document, ByVal iuList As List(Of IndoorUnit), ByVal vnList As List(Of Ventilator)) As Integer
        'Get Limit of Have old type
        Dim limit As FixedControllerLimit = FixedDatas.ControllerLimits.GetItem(1, 0)
        ' An empty indoor unit list skips straight to the ventilator checks.
        For Each iu As IndoorUnit In iuList
            'IU is Old
            If iu.Master IsNot Nothing AndAlso iu.Master.AgeNumber <> 0 Then
                Return If(IsNothing(limit), 8, limit.GroupByAB)
            End If
            'Old IDU > 0
            If GetOldTypeIndoorUnitCountInTubingSystem(iu.TubingSystem) >= 1 Then
                Return If(IsNothing(limit), 8, limit.GroupByAB)
            End If
            'Old OU > 0
            For Each ou As OutdoorUnit In iu.TubingSystem.OutdoorUnits
                ' Each outdoor unit in the indoor unit's tubing system is checked by its master.
                If ou.Master.AgeNumber <> 0 Then
                    Return If(IsNothing(limit), 8, limit.GroupByAB)
                End If
            Next
            'RC is Old
            For Each rc As FixedRemoteController In iu.RemoteControllers
                If rc.AgeNumber <> 0 Then
                    Return If(IsNothing(limit), 8, limit.GroupByAB)
                End If
            Next

            'Check RC of IUs in the same tubing system
            For Each rciu As IndoorUnit In iu.TubingSystem.IndoorUnits
                ' Remote controllers of every indoor unit in the same tubing system count, not
                ' only those of the listed unit.
                For Each rc As FixedRemoteController In rciu.RemoteControllers
                    If rc.AgeNumber <> 0 Then Return If(IsNothing(limit), 8, limit.GroupByAB)
                Next
            Next
            'Check CC_IUvIDUs
            Dim cciList As List(Of CentralControllerImage) = CentralControl.GetCentralControllerListAttachedTubingSystem(iu.TubingSystem.Key, True)
            For Each cci As CentralControllerImage In cciList
                ' A controller without a master is skipped here instead of being treated as old.
                If Not IsNothing(cci.Master) AndAlso cci.Master.IsOldAgeNumber Then
                    Return If(IsNothing(limit), 8, limit.GroupByAB)
                End If
            Next
        Next
        'Get Limit of Have old type
        If Not IsNothing(vnList) Then
            ' Each ventilator is checked by its master, its remote controllers, and its schedule
            ' timer if present.
            For Each vn As Ventilator In vnList
                If vn.Master.AgeNumber <> 0 Then
                    Return If(IsNothing(limit), 8, limit.GroupByAB)
                End If
                For Each rc As FixedRemoteController In vn.RemoteControllers
                    If rc.AgeNumber <> 0 Then Return If(IsNothing(limit), 8, limit.GroupByAB)
                Next
                If Not IsNothing(vn.ScheduleTimer) AndAlso vn.ScheduleTimer.AgeNumber <> 0 Then
                    Return If(IsNothing(limit), 8, limit.GroupByAB)
                End If
            Next
        End If

        'Return Default Value When all is New Type 
        limit = FixedDatas.ControllerLimits.GetItem(0, 0)
        ' Only when nothing old was found is row 0 used.
        Return If(IsNothing(limit), 8, limit.GroupByAB)
    End Function

#End Region

#End Region

End Class
