' Keeps one isometric drawing entry per tubing system and optional floor, and keeps those entries
' in step with the owning document's tubing systems. Entries are created with this collection as
' owner by Add, AddRange or Refresh, found by reference comparison, and removed by key. Refresh
' removes stale entries and creates missing ones. AppendXml writes only the valid entries and then
' drops the rest. LoadXml and Import replace the whole contents.
Imports System.Xml
Imports Belnedex.ExBook.EC
Imports System.Collections.Generic

<System.Serializable> Public Class IsometricDataCollection
    Inherits List(Of IsometricData)

    ''' <summary>
    ''' Set only by the constructor. Refresh and AppendXml read its TubingSystems with no null
    ''' check, so a document is needed before either is called.
    ''' </summary>
    Private _Document As Document = Nothing
    Public WhileNSysteName As String = ""

    Public ReadOnly Property Document() As Document
        Get
            Return Me._Document
        End Get
    End Property

    Public Sub New(ByVal document As Document)
        MyBase.New()
        Me._Document = document
    End Sub

    ''' <summary>
    ''' Matches by reference, so an equal but separate TubingSystem instance yields nothing. The
    ''' returned list is new, so changing it leaves the collection untouched.
    ''' </summary>
    Public Overloads Function GetItems(ByVal system As TubingSystem) As List(Of IsometricData)

        Dim result As New List(Of IsometricData)
        For Each p As IsometricData In Me
            If p.TubingSystem Is system Then
                result.Add(p)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Returns the first match or Nothing. A floor of Nothing matches only the floor-less entry,
    ''' which is how Refresh checks for it.
    ''' </summary>
    Public Overloads Function GetItem(ByVal system As TubingSystem, ByVal floor As Floor) As IsometricData

        Dim result As IsometricData = Nothing
        For Each p As IsometricData In Me
            If p.TubingSystem Is system AndAlso
                p.Floor Is floor Then
                result = p
                Exit For
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' A Building system with 3 floors gets 3 entries and no floor-less one. Any other system,
    ''' including a Building system with zero floors, gets one entry with no floor.
    ''' </summary>
    Public Overloads Function AddRange(ByVal ts As TubingSystem) As List(Of IsometricData)
        Dim list As New List(Of IsometricData)

        If ts.FloorStructure = FloorStructureKey.Building Then
            If ts.Floors.Count > 0 Then
                For Each floor In ts.Floors
                    list.Add(Me.Add(ts, floor))
                Next
            Else
                list.Add(Me.Add(ts))
            End If
        Else
            list.Add(Me.Add(ts))
        End If

        Return list
    End Function

    ''' <summary>
    ''' There is no duplicate check, so a repeated system and floor gives a second entry that
    ''' GetItem never returns.
    ''' </summary>
    Public Overloads Function Add(ByVal ts As TubingSystem, Optional ByVal floor As Floor = Nothing) As IsometricData
        Dim item As New IsometricData(Me, ts, floor)
        MyBase.Add(item)

        Return item
    End Function

    ''' <summary>
    ''' A floorKey of -1 selects the floor-less entry, and only the first match is removed. With no
    ''' match, List.Remove receives Nothing and removes nothing.
    ''' </summary>
    Public Overloads Sub Remove(ByVal systemKey As Integer, ByVal floorKey As Integer)
        Dim item As IsometricData = Nothing
        For Each i As IsometricData In Me
            If i.TubingSystem.Key = systemKey Then
                If (floorKey = -1 AndAlso i.Floor Is Nothing) OrElse
                    (i.Floor IsNot Nothing AndAlso i.Floor.Key = floorKey) Then
                    item = i
                    Exit For
                End If
            End If
        Next

        MyBase.Remove(item)
    End Sub

    Public Overloads Sub Remove(ByVal systemKey As Integer)

        ' Matches are collected first because removing from a List during For Each throws
        ' InvalidOperationException.
        Dim list As List(Of IsometricData) = New List(Of IsometricData)()
        For Each i In Me
            If i.TubingSystem.Key = systemKey Then
                list.Add(i)
            End If
        Next

        For Each i In list
            MyBase.Remove(i)
        Next i
    End Sub

    Public Sub Refresh()
        ' Runs backwards so that RemoveAt only shifts items already visited. With 3 items,
        ' removing index 2 leaves 1 and 0 valid.
        For index = Me.Count - 1 To 0 Step -1

            Dim item = MyBase.Item(index)
            If Not Me.Document.TubingSystems.Contains(item.TubingSystem) Then
                Me.RemoveAt(index)
            ElseIf item.TubingSystem.FloorStructure = FloorStructureKey.Building Then
                If item.Floor IsNot Nothing AndAlso
                    Not item.TubingSystem.Floors.Contains(item.Floor) Then
                    Me.RemoveAt(index)
                End If
            End If
        Next

        ' Skips the three named systems, although their existing entries survive the pass above.
        ' Unlike AddRange, a Building system gets a floor-less entry as well as one per floor.
        For Each ts As TubingSystem In Me.Document.TubingSystems
            If Not ts.Text.Equals("Central Controls") AndAlso
                Not ts.Text.Equals("Ventilators") AndAlso
                Not ts.Text.Equals("ERV") Then
                If Me.GetItem(ts, Nothing) Is Nothing Then
                    Me.Add(ts, Nothing)
                End If
                If ts.FloorStructure = FloorStructureKey.Building Then
                    For Each floor As Floor In ts.Floors
                        If Me.GetItem(ts, floor) Is Nothing Then
                            Me.Add(ts, floor)
                        End If
                    Next
                End If
            End If
        Next
    End Sub


    Public Sub LoadXml(ByVal parent As XmlElement)
        Me.Clear()
        ' Expects every child node to be an element, and each one becomes an entry owned by this
        ' collection.
        For Each child As XmlElement In parent.ChildNodes
            Dim p As New IsometricData(Me)
            p.LoadXml(child)
            MyBase.Add(p)
        Next
    End Sub

    Public Sub AppendXml(ByVal parent As XmlElement)
        'Remove items which are not existed.
        Dim toRemove As List(Of IsometricData) = New List(Of IsometricData)

        For Each iso As IsometricData In Me

            If Me._Document.TubingSystems.Contains(iso.TubingSystem) Then
                ' A Single system is written only without a floor. Any FloorStructure other than
                ' Single or Building is dropped.
                If iso.TubingSystem.FloorStructure = FloorStructureKey.Single AndAlso iso.Floor Is Nothing Then
                    iso.AppendXml(XmlTools.AppendElement(parent, "Item"))
                ElseIf iso.TubingSystem.FloorStructure = FloorStructureKey.Building Then
                    If iso.Floor Is Nothing OrElse iso.TubingSystem.Floors.Contains(iso.Floor) Then
                        iso.AppendXml(XmlTools.AppendElement(parent, "Item"))
                    Else
                        toRemove.Add(iso)
                    End If
                Else
                    toRemove.Add(iso)
                End If
            Else
                toRemove.Add(iso)
            End If

        Next

        ' Removal waits until enumeration ends, so the pruned entries are absent both from the XML
        ' and from the collection.
        For Each iso As IsometricData In toRemove
            MyBase.Remove(iso)
        Next
    End Sub

    Public Sub Import(ByVal collection As IsometricDataCollection)
        Me.Clear()
        For Each source As IsometricData In collection
            ' The copies are owned by this collection, not by the source collection.
            Dim item = New IsometricData(Me)
            item.Import(source)
            MyBase.Add(item)
        Next
    End Sub

    Public Sub ResetView(ByVal ts As TubingSystem)
        For Each iso As IsometricData In Me
            If iso.TubingSystem Is ts Then
                iso.ResetView()
            End If
        Next
    End Sub

End Class
