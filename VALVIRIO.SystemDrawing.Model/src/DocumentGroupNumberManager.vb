''' <summary>
''' Answers questions about control-wiring group names across every tubing system of one document.
''' Group membership means the GroupName string of an indoor unit, ventilator or ERV kit equals the
''' given key. Every query walks _document.TubingSystems afresh, so results reflect the document's
''' state at the time of the call and nothing is cached. GetGroupKeyFromText only parses text into a
''' clamped number and reads no document state.
''' </summary>
Public Class DocumentGroupNumberManager
#Region "Fields"
    ''' <summary>
    ''' Set once by the constructor; every query reads its TubingSystems.
    ''' </summary>
    Private _document As Document = Nothing
#End Region ' Fields

#Region "Constructors"

    Public Sub New(ByVal document As Document)
        _document = document
    End Sub

#End Region ' Constructors

#Region "Properties"

    Public ReadOnly Property Document() As Document
        Get
            Return _document
        End Get
    End Property

#End Region ' Properties

#Region "Public Methods"

    ''' <summary>
    ''' Counts members of all three kinds whose GroupName equals groupKey, summed over all tubing
    ''' systems; gives 0 when the document has no tubing systems.
    ''' </summary>
    Public Function GetControlWiringGroupKeyUsedCount(ByVal groupKey As String) As Integer
        Dim count As Integer = 0
        For Each ts As TubingSystem In _document.TubingSystems
            For Each iu In ts.IndoorUnits
                If iu.GroupName = groupKey Then
                    count += 1
                End If
            Next
            For Each vent In ts.Ventilators
                If vent.GroupName = groupKey Then
                    count += 1
                End If
            Next
            For Each ervKit In ts.ERVKits
                If ervKit.GroupName = groupKey Then
                    count += 1
                End If
            Next
        Next
        Return count
    End Function

    ''' <summary>
    ''' Header members are inserted at index 0, so the last header found ends up first. For example,
    ''' scanning A (normal), H1 (header), H2 (header) yields H2, H1, A.
    ''' </summary>
    Public Function GetControlWiringGroupKeyUsedIndoorUnitList(ByVal groupKey As String) As List(Of ISystemObject)
        Dim list As New List(Of ISystemObject)
        For Each ts As TubingSystem In Document.TubingSystems
            For Each iu In ts.IndoorUnits
                If iu.GroupName = groupKey Then
                    If iu.GroupControl = GroupControlStats.Header Then
                        list.Insert(0, iu)
                    Else
                        list.Add(iu)
                    End If
                End If
            Next
            ' Ventilators are gathered only from a tubing system whose Text is exactly
            ' "Ventilators", unlike the count above, which scans every system.
            If ts.Text = "Ventilators" Then
                For Each vent As Ventilator In ts.Ventilators
                    If vent.GroupName = groupKey Then
                        If vent.GroupControl = GroupControlStats.Header Then
                            list.Insert(0, vent)
                        Else
                            list.Add(vent)
                        End If
                    End If
                Next
            End If
            ' ERV kits are likewise taken only from a system whose Text is "ERV".
            If ts.Text = "ERV" Then
                For Each erv In ts.ERVKits
                    If erv.GroupName = groupKey Then
                        If erv.GroupControl = GroupControlStats.Header Then
                            list.Insert(0, erv)
                        Else
                            list.Add(erv)
                        End If
                    End If
                Next
            End If
        Next
        Return list
    End Function

    ''' <summary>
    ''' Only indoor units decide whether a tubing system is listed. Each system appears at most
    ''' once, in enumeration order.
    ''' </summary>
    Public Function GetControlWiringGroupKeyUsedTubingSystemList(ByVal groupKey As String) As List(Of TubingSystem)
        Dim tubingSystemList As New List(Of TubingSystem)
        For Each ts As TubingSystem In _document.TubingSystems
            For Each iu In ts.IndoorUnits
                If iu.GroupName = groupKey Then
                    If Not tubingSystemList.Contains(ts) Then
                        tubingSystemList.Add(ts)
                        ' One match is enough to include this system, so the rest of its units are
                        ' skipped.
                        Exit For
                    End If
                End If
            Next
        Next
        Return tubingSystemList
    End Function

    ''' <summary>
    ''' Returns distinct non-empty group names in order of first appearance, scanning indoor units,
    ''' then ventilators, then ERV kits within each system.
    ''' </summary>
    Public Function GetGroupNumberList() As List(Of String)
        Dim grpNoList As New List(Of String)
        For Each ts As TubingSystem In _document.TubingSystems
            For Each iu In ts.IndoorUnits
                If iu.GroupName.Length > 0 Then
                    If Not grpNoList.Contains(iu.GroupName) Then
                        grpNoList.Add(iu.GroupName)
                    End If
                End If
            Next
            For Each vent In ts.Ventilators
                If vent.GroupName.Length > 0 Then
                    If Not grpNoList.Contains(vent.GroupName) Then
                        grpNoList.Add(vent.GroupName)
                    End If
                End If
            Next
            For Each ervKit In ts.ERVKits
                If ervKit.GroupName.Length > 0 Then
                    If Not grpNoList.Contains(ervKit.GroupName) Then
                        grpNoList.Add(ervKit.GroupName)
                    End If
                End If
            Next
        Next
        Return grpNoList
    End Function

    ''' <summary>
    ''' Clamps the parsed value into 0..99. For example, "150" gives 99, "-3" gives 0, and "abc" or
    ''' "" gives 0.
    ''' </summary>
    Public Function GetGroupKeyFromText(ByVal txt As String) As Integer
        Dim key As Integer = 0
        If txt.Length > 0 Then
            If Integer.TryParse(txt, key) Then
                If key <= 0 Then
                    key = 0
                ElseIf key > 99 Then
                    key = 99
                End If
            Else
                key = 0
            End If
        End If
        Return key
    End Function

    ''' <summary>
    ''' True when indoor units carrying groupKey sit in two or more tubing systems.
    ''' </summary>
    Public Function IsControlWiringGroupKeyUsedOtherTubingSystem(ByVal groupKey As String) As Boolean
        Return GetControlWiringGroupKeyUsedTubingSystemList(groupKey).Count > 1
    End Function

    ''' <summary>
    ''' Finds the smallest IndexOf among systems that use groupKey. Systems with a larger IndexOf
    ''' than the current minimum are skipped, so enumeration order does not matter. For example, if
    ''' systems with IndexOf 2 and 5 use the key, only IndexOf 2 returns true.
    ''' </summary>
    Public Function IsFirstGroupingTubingSystem(ByVal groupKey As String, ByVal ts As TubingSystem) As Boolean
        Dim indexOfKey As Integer = Integer.MaxValue
        For Each tsTemp As TubingSystem In _document.TubingSystems
            If tsTemp.IndexOf <= indexOfKey Then
                For Each iu In tsTemp.IndoorUnits
                    If iu.GroupName = groupKey Then
                        indexOfKey = tsTemp.IndexOf
                        ' Only the indoor-unit loop exits here; the ventilator and ERV loops still
                        ' run and can only assign the same index.
                        Exit For
                    End If
                Next
                For Each vent In tsTemp.Ventilators
                    If vent.GroupName = groupKey Then
                        indexOfKey = tsTemp.IndexOf
                        Exit For
                    End If
                Next
                For Each ervKit In tsTemp.ERVKits
                    If ervKit.GroupName = groupKey Then
                        indexOfKey = tsTemp.IndexOf
                        Exit For
                    End If
                Next
            End If
        Next
        ' If no system uses the key, indexOfKey is still Integer.MaxValue and the comparison is
        ' against that.
        Return ts.IndexOf = indexOfKey
    End Function

    ''' <summary>
    ''' Mirror of IsFirstGroupingTubingSystem that tracks the largest IndexOf; it starts at -1 when
    ''' no system holds the key.
    ''' </summary>
    Public Function IsLastGroupingTubingSystem(ByVal groupKey As String, ByVal ts As TubingSystem) As Boolean
        Dim indexOfKey As Integer = -1
        For Each tsTemp As TubingSystem In _document.TubingSystems
            If tsTemp.IndexOf >= indexOfKey Then
                For Each iu In tsTemp.IndoorUnits
                    If iu.GroupName = groupKey Then
                        indexOfKey = tsTemp.IndexOf
                        Exit For
                    End If
                Next
                For Each vent In tsTemp.Ventilators
                    If vent.GroupName = groupKey Then
                        indexOfKey = tsTemp.IndexOf
                        Exit For
                    End If
                Next
                For Each ervKit In tsTemp.ERVKits
                    If ervKit.GroupName = groupKey Then
                        indexOfKey = tsTemp.IndexOf
                        Exit For
                    End If
                Next
            End If
        Next
        Return ts.IndexOf = indexOfKey
    End Function
#End Region ' Public Methods
End Class
