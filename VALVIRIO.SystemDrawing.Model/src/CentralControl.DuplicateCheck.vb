' Checks unit addresses in a list of AddressCheck entries for duplicates, one unit category at a
' time, and reports the first clash as a message code paired with the offending unit. Each
' category is split into entries flagged IsGroupMember, which get checked, and the remaining
' entries, whose addresses seed the comparison pool adrsSum. Outdoor units are checked first, then
' indoor units together with leak detector interfaces, then ventilators, then ERV kits. adrsSum is
' cleared before each category so pools never mix, and the first hit ends the whole check, so a
' clash in an earlier category hides any in later ones.
Imports VALVIRIO.CadDrawing.GlobalModule

Partial Public Class CentralControl
#Region "ダメな場合はMsgBox.ShowError"
    ''' <summary>
    ''' Returns key D0004M0006 for an outdoor clash, or D0004M0007 for an indoor, leak detector,
    ''' ventilator or ERV clash, with the unit as value. An empty key with Nothing means no
    ''' duplicate was found. targetSystem only narrows the outdoor phase.
    ''' </summary>
    Public Shared Function DuplicateCheck1(targetSystem As TubingSystem, srcAdrsList As List(Of AddressCheck), _
                                           Optional systemTabTextList As List(Of String) = Nothing) As KeyValuePair(Of String, Object)

        'ControllerAddress決定
        Dim adrsList = srcAdrsList.Where(Function(adrsCheck) TypeOf adrsCheck.UnitObject Is OutdoorUnit AndAlso adrsCheck.IsGroupMember).Select(Function(adrsCheck) New With {.AddressCheck = adrsCheck, .UnitObject = adrsCheck.UnitObject, .OutdoorUnit = CType(adrsCheck.UnitObject, OutdoorUnit), .AddressItem = CType(adrsCheck.UnitObject, OutdoorUnit).Address})

        ' Reused for every category and replaced before each loop.
        Dim targetAdrsList As IEnumerable(Of AddressCheck) = Nothing
        Dim isLcs As Boolean = False
        ' Only consulted when isLcs is True, where it decides whether the outdoor loop skips every
        ' entry.
        Dim isLcSplit As Boolean = False

        ' A missing system checks all member outdoor units, an LC system only LC members, and any
        ' other system only non-LC members.
        If targetSystem Is Nothing Then
            targetAdrsList = adrsList.Select(Function(item) item.AddressCheck)
        ElseIf targetSystem.IsLC Then
            isLcs = True
            Dim lcList = adrsList.Where(Function(item) item.OutdoorUnit.TubingSystem.IsLC)
            ' True only when every LC member is SplitSingle. With two LC members, both SplitSingle
            ' gives 2 = 2 and True, while one SplitSingle gives 1 = 2 and False. An empty LC list
            ' gives 0 = 0 and True, but then nothing is looped.
            isLcSplit = lcList.Count = lcList.Where(Function(item) item.OutdoorUnit.TubingSystem.LcType = LCType.SplitSingle).Count
            targetAdrsList = lcList.Select(Function(item) item.AddressCheck)
        Else
            targetAdrsList = adrsList.Where(Function(item) Not item.OutdoorUnit.TubingSystem.IsLC).Select(Function(item) item.AddressCheck)
        End If

        Dim adrsSum As New List(Of String)

        '他system設定分
        Dim lastOtherAdrs As IEnumerable(Of String) = srcAdrsList.Where(Function(adrsCheck) TypeOf adrsCheck.UnitObject Is OutdoorUnit AndAlso Not adrsCheck.IsGroupMember).Select(Function(adrsCheck) adrsCheck.Address)
        ' Outdoor units that are not group members supply the addresses each member address is
        ' compared against.
        If lastOtherAdrs IsNot Nothing Then
            adrsSum.AddRange(lastOtherAdrs)
        End If

        For Each adrsCheck As AddressCheck In targetAdrsList
            ' For an LC system, an all-SplitSingle set skips every outdoor entry, so no outdoor
            ' duplicate can be reported; otherwise only entries at address "30" are exempt.
            If isLcs Then
                If isLcSplit Then
                    If adrsCheck.UnitObject Is Nothing OrElse Not TypeOf adrsCheck.UnitObject Is OutdoorUnit Then Continue For
                    Dim ou As OutdoorUnit = CType(adrsCheck.UnitObject, OutdoorUnit)
                    Continue For
                ElseIf adrsCheck.Address = "30" Then
                    If adrsCheck.UnitObject Is Nothing OrElse Not TypeOf adrsCheck.UnitObject Is OutdoorUnit Then Continue For
                    Dim ou As OutdoorUnit = CType(adrsCheck.UnitObject, OutdoorUnit)
                    Continue For
                End If
            End If
            ' Compared against adrsSum through IsDuplicateAddress; the first match returns at once
            ' with the outdoor message code.
            If IsDuplicateAddress(adrsSum, adrsCheck.Address) Then
                If adrsCheck.UnitObject IsNot Nothing AndAlso TypeOf adrsCheck.UnitObject Is OutdoorUnit Then
                    Dim ou As OutdoorUnit = CType(adrsCheck.UnitObject, OutdoorUnit)
                End If
                Return New KeyValuePair(Of String, Object)("D0004M0006", adrsCheck.UnitObject)
            End If
        Next

        'IU address 
        Dim iuList As IEnumerable(Of AddressCheck) = srcAdrsList.Where(Function(adrsCheck) TypeOf adrsCheck.UnitObject Is IndoorUnit OrElse TypeOf adrsCheck.UnitObject Is LeakDetectorIF).Select(Function(adrsCheck) adrsCheck)
        '当systemかつ、Lineの設定分
        targetAdrsList = iuList.Where(Function(adrsCheck) adrsCheck.IsGroupMember)
        ' Drops the outdoor addresses before the indoor phase; indoor units and leak detector
        ' interfaces share this one pool, so an indoor unit and a detector at the same address
        ' clash.
        adrsSum.Clear()

        Dim lastIuAdrs = iuList.Where(Function(adrsCheck) Not adrsCheck.IsGroupMember).Select(Function(adrsCheck) adrsCheck.Address)

        If lastIuAdrs IsNot Nothing Then
            adrsSum.AddRange(lastIuAdrs)
        End If

        For Each adrsCheck As AddressCheck In targetAdrsList
            If TypeOf adrsCheck.UnitObject Is IndoorUnit Then
                Dim ou As IndoorUnit = CType(adrsCheck.UnitObject, IndoorUnit)
            ElseIf TypeOf adrsCheck.UnitObject Is LeakDetectorIF Then
                Dim ou As LeakDetectorIF = CType(adrsCheck.UnitObject, LeakDetectorIF)
            End If

            If IsDuplicateAddress(adrsSum, adrsCheck.Address) Then
                Return New KeyValuePair(Of String, Object)("D0004M0007", adrsCheck.UnitObject)
            End If
        Next

        'Ventilator
        Dim ventilatorList As IEnumerable(Of AddressCheck) = srcAdrsList.Where(Function(adrsCheck) TypeOf adrsCheck.UnitObject Is Ventilator).Select(Function(adrsCheck) adrsCheck)
        '当systemかつ、Lineの設定分
        targetAdrsList = ventilatorList.Where(Function(adrsCheck) adrsCheck.IsGroupMember)
        ' Ventilators get their own pool, so a ventilator sharing an address with an indoor unit
        ' is not reported. A ventilator clash returns the same code as an indoor clash.
        adrsSum.Clear()

        Dim lastVentilatorAddress = ventilatorList.Where(Function(adrsCheck) Not adrsCheck.IsGroupMember).Select(Function(adrsCheck) adrsCheck.Address)

        If lastVentilatorAddress IsNot Nothing Then
            adrsSum.AddRange(lastVentilatorAddress)
        End If

        ' The cast matches the filter, since ventilatorList only holds entries whose unit is a
        ' Ventilator.
        For Each adrsCheck As AddressCheck In targetAdrsList
            Dim ou As Ventilator = CType(adrsCheck.UnitObject, Ventilator)
            If IsDuplicateAddress(adrsSum, adrsCheck.Address) Then
                Return New KeyValuePair(Of String, Object)("D0004M0007", adrsCheck.UnitObject)
            End If
        Next

        'erv
        Dim ervList As IEnumerable(Of AddressCheck) = srcAdrsList.Where(Function(adrsCheck) TypeOf adrsCheck.UnitObject Is ERVKit).Select(Function(adrsCheck) adrsCheck)
        '当systemかつ、Lineの設定分
        targetAdrsList = ervList.Where(Function(adrsCheck) adrsCheck.IsGroupMember)
        ' ERV kits likewise form a separate pool and report the indoor message code.
        adrsSum.Clear()

        Dim lastERVAddress = ervList.Where(Function(adrsCheck) Not adrsCheck.IsGroupMember).Select(Function(adrsCheck) adrsCheck.Address)

        If lastERVAddress IsNot Nothing Then
            adrsSum.AddRange(lastERVAddress)
        End If

        For Each adrsCheck As AddressCheck In targetAdrsList
            Dim ou As ERVKit = CType(adrsCheck.UnitObject, ERVKit)
            If IsDuplicateAddress(adrsSum, adrsCheck.Address) Then
                Return New KeyValuePair(Of String, Object)("D0004M0007", adrsCheck.UnitObject)
            End If
        Next

        ' Reached only when no category had a clash; the empty key marks success.
        Return New KeyValuePair(Of String, Object)(String.Empty, Nothing)

    End Function
#End Region


End Class
