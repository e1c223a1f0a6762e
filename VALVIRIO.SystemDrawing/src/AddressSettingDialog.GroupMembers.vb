' Builds lists of the units in one tubing system for the address setting dialog. Each function
' rewrites every unit it collects: the system name, a "system-key" unit number and the group
' address. It then calls RefreshAddresses before adding the unit, so calling these functions
' changes the document's units rather than only reading them. GetGrpMember handles
' group-controlled units for each group name. GetIndividuals handles indoor units without group
' control, and GetLeakDetectorIF handles leak detector interfaces. Only indoor units also go
' through setGroupInfo.
Option Explicit On
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Forms
Imports VALVIRIO.SystemDrawing.Help
Imports VALVIRIO.SystemDrawing.Handler
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports C1.Win.C1Input
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.Win.Drawing

    Partial Public Class AddressSettingDialog
        Inherits DialogBase
        Implements IAddressSettingDialog

#Region "Private Methods"

        ''' <summary>除外するシステムキー（なし）</summary>
        Private Const Ts_Ind As Integer = -1

        ''' <summary>
        ''' Within each group, the output order is indoor master, indoor subordinates, ventilator
        ''' master, ventilator subordinates, ERV master, then ERV subordinates. Group names come
        ''' from ts's units marked Group, but members are fetched through the document's
        ''' IndoorUnitGroups, so units from other tubing systems can appear.
        ''' </summary>
        Private Function GetGrpMember(ByVal ts As TubingSystem) As List(Of Object)
            Dim members As New List(Of Object)
            ' Unit number pattern: system name "A" and key 3 give "A-3".
            Dim FullNumberFormat As String = "{0}-{1}"
            With _document.IndoorUnitGroups
                ' Grouping by GroupName handles each group name once per tubing system, even when
                ' several of its units are marked Group.
                For Each grp As IGrouping(Of String, IndoorUnit) In ts.IndoorUnits.OrderBy(Function(a) a.TubingSystem.Order) _
                                                                                   .Where(Function(a) a.GroupControl = GroupControlStats.Group) _
                                                                                   .GroupBy(Function(a) a.GroupName)
                    Dim grpname As String = grp.Key
                    ' grpSysName carries the most recent master's system name forward. Ventilator
                    ' subordinates with no ventilator master take the indoor master's name, and
                    ' ERV subordinates with no ERV master take the ventilator or indoor one.
                    Dim grpSysName As String = ""
                    Dim parentList = .GetIndoorUnitList(grpname, Ts_Ind)
                    Dim groupMasterinList = parentList.Where(Function(a) a IsNot Nothing AndAlso a.HasGroupMaster()).ToList
                    Dim groupMaster As IndoorUnit = Nothing
                    If groupMasterinList IsNot Nothing AndAlso groupMasterinList.Count > 0 Then
                        ' When several units in a group are marked Group, the one with the lowest
                        ' Order becomes the master, and only that one is added here.
                        groupMaster = (From ind In groupMasterinList.Where(Function(a) a.GroupControl = GroupControlStats.Group) Order By ind.Order).First
                        groupMaster.Address.SystemName = groupMaster.TubingSystem.SystemName
                        groupMaster.Address.IndoorUnitNumber = String.Format(FullNumberFormat, groupMaster.TubingSystem.SystemName, groupMaster.Key.ToString)
                        ' The group address is the numeric value of the GroupControl enum written
                        ' as text, so masters and subordinates get different values.
                        groupMaster.Address.GroupAddress = CInt(groupMaster.GroupControl).ToString
                        groupMaster.RefreshAddresses()
                        setGroupInfo(groupMaster)
                        members.Add(groupMaster)
                        grpSysName = groupMaster.Address.SystemName
                    End If

                    ' Subordinates are sorted by tubing system key first and then by Order, so
                    ' those from the same system stay together.
                    Dim grpsubs = (From ind In groupMasterinList.Where(Function(a) a.GroupControl = GroupControlStats.Subordinate) Order By ind.TubingSystem.Key, ind.Order).ToList

                    For Each childIn In grpsubs
                        ' Subordinates take the master's system name and are numbered under the
                        ' master's tubing system even when they belong to another system. For
                        ' example, a master in "A" and a subordinate with key 7 give "A-7".
                        childIn.Address.SystemName = groupMaster.Address.SystemName
                        childIn.Address.IndoorUnitNumber = String.Format(FullNumberFormat, groupMaster.TubingSystem.SystemName, childIn.Key.ToString)
                        childIn.Address.GroupAddress = CInt(childIn.GroupControl).ToString
                        childIn.RefreshAddresses()
                        setGroupInfo(childIn)
                        members.Add(childIn)
                    Next

                    Dim vtlst = .GetVentilatorList(grpname, Ts_Ind)
                    If vtlst IsNot Nothing Then
                        Dim vtpMaster As Ventilator = Nothing
                        Dim vtMasters = (From itm In vtlst.Where(Function(a) a.GroupControl = GroupControlStats.Group) Order By itm.Order).ToList()

                        If vtMasters IsNot Nothing AndAlso vtMasters.Count > 0 Then
                            vtpMaster = vtMasters.First()
                            ' Ventilator masters use the fixed system name "Ventilators" instead
                            ' of a tubing system name, so key 2 gives "Ventilators-2".
                            vtpMaster.Address.SystemName = "Ventilators"
                            vtpMaster.Address.IndoorUnitNumber = String.Format(FullNumberFormat, "Ventilators".ToString, vtpMaster.Key.ToString)
                            vtpMaster.Address.GroupAddress = CInt(vtpMaster.GroupControl).ToString
                            vtpMaster.RefreshAddresses()
                            members.Add(vtpMaster)
                            grpSysName = vtpMaster.Address.SystemName

                        End If
                        Dim vtChilds = (From itm In vtlst.Where(Function(a) a.GroupControl = GroupControlStats.Subordinate) Order By itm.Order).ToList
                        For Each vx In vtChilds
                            ' SystemName follows grpSysName, while the unit number always uses the
                            ' "Ventilators" prefix, so the two can differ.
                            vx.Address.SystemName = grpSysName
                            vx.Address.IndoorUnitNumber = String.Format(FullNumberFormat, "Ventilators".ToString, vx.Key.ToString)
                            vx.Address.GroupAddress = CInt(vx.GroupControl).ToString
                            vx.RefreshAddresses()
                            members.Add(vx)
                        Next
                    End If


                    '//======ERV ===


                    Dim ervList = .GetERVKitList(grpname, Ts_Ind)
                    If (ervList IsNot Nothing) Then

                        Dim ervMaste As ERVKit = Nothing

                        Dim masters = (From itm In ervList.Where(Function(a) a.GroupControl = GroupControlStats.Group) Order By itm.Order).ToList()

                        If (masters IsNot Nothing) AndAlso (masters.Count > 0) Then

                            ervMaste = masters.First()

                            ' ERV masters use the fixed system name "ERV"; key 4 gives "ERV-4".
                            ervMaste.Address.SystemName = "ERV"
                            ervMaste.Address.IndoorUnitNumber = String.Format(FullNumberFormat, "ERV".ToString, ervMaste.Key.ToString)
                            ervMaste.Address.GroupAddress = CInt(ervMaste.GroupControl).ToString
                            ervMaste.RefreshAddresses()
                            members.Add(ervMaste)
                            grpSysName = ervMaste.Address.SystemName
                        End If

                        Dim ervsubs = (From itm In ervList.Where(Function(a) a.GroupControl = GroupControlStats.Subordinate) Order By itm.Order).ToList()

                        For Each erv In ervsubs

                            ' As with ventilators, the system name is inherited while the number
                            ' keeps the "ERV" prefix.
                            erv.Address.SystemName = grpSysName
                            erv.Address.IndoorUnitNumber = String.Format(FullNumberFormat, "ERV".ToString, erv.Key.ToString)
                            erv.Address.GroupAddress = CInt(erv.GroupControl).ToString
                            erv.RefreshAddresses()
                            members.Add(erv)
                        Next


                    End If
                    '//======ERV ===


                Next
            End With
            Return members
        End Function


        ''' <summary>
        ''' The first pass takes ts's SingleOrMaster units by Order. The second pass adds every
        ''' design indoor unit in the document that is neither Group nor Subordinate, sorted by
        ''' GroupName then Order, and is not limited to ts.
        ''' </summary>
        Private Function GetIndividuals(ByVal ts As TubingSystem) As List(Of Object)
            Dim members As New List(Of Object)
            Dim excludeStats(1) As GroupControlStats
            Dim indoors As List(Of IndoorUnit) = Nothing
            indoors = (From ind In ts.IndoorUnits.Where(Function(a) a.GroupControl = GroupControlStats.SingleOrMaster) Order By ind.Order).ToList
            For Each ind In indoors
                ind.Address.SystemName = ind.Address.SystemName
                ' The unit number reuses the system name the unit already holds, so "B" with key 5
                ' gives "B-5".
                ind.Address.IndoorUnitNumber = ind.Address.SystemName & "-" & ind.Key.ToString
                ind.Address.GroupAddress = CInt(ind.GroupControl).ToString
                ind.RefreshAddresses()
                setGroupInfo(ind)
                members.Add(ind)
            Next
            indoors = (From ind In _document.ForDesignIndoorUnits.Where(Function(a) a.GroupControl <> GroupControlStats.Group And a.GroupControl <> GroupControlStats.Subordinate) Order By ind.GroupName, ind.Order).ToList
            For Each ind In indoors
                ind.Address.SystemName = ind.Address.SystemName
                ind.Address.IndoorUnitNumber = ind.Address.SystemName & "-" & ind.Key.ToString
                ind.Address.GroupAddress = CInt(ind.GroupControl).ToString
                ind.RefreshAddresses()
                setGroupInfo(ind)
                members.Add(ind)
            Next
            Return members
        End Function

        ''' <summary>
        ''' Each leak detector interface in ts, taken in collection order, is numbered from its
        ''' existing system name. Its group address is always "0", and it does not go through
        ''' setGroupInfo.
        ''' </summary>
        Private Function GetLeakDetectorIF(ByVal ts As TubingSystem) As List(Of Object)
            Dim members As New List(Of Object)
            For Each ldIF In ts.LeakDetectorIFs
                ldIF.Address.SystemName = ldIF.Address.SystemName
                ldIF.Address.IndoorUnitNumber = ldIF.Address.SystemName & "-" & ldIF.Key.ToString
                ldIF.Address.GroupAddress = "0"
                ldIF.RefreshAddresses()
                members.Add(ldIF)
            Next
            Return members
        End Function

#End Region
    End Class
