' Holds the branches of one tubing system, creates Branch items bound to it, and gives a new
' branch the next free display order. SortByOrder only assigns an order to the branch passed in
' and does not rearrange the collection. DisposeItems clears each branch's shape before disposing
' it.
Option Strict On
Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.Primitive
Imports System.Collections.Generic
Imports MultiLanguageUtility

<Serializable()>
Public Class Branches
    Inherits SpgDocumentCountKeyCollectionBase(Of Branches, Branch)

    ''' <summary>
    ''' Branches reach their page and risers through this reference, which is NonSerialized.
    ''' </summary>
    <NonSerialized()> _
    Private _ts As TubingSystem = Nothing


    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(document)
        _objectType = ObjectTypeKeys.分岐菅
        _ts = ts
    End Sub
    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
    End Property
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New Branch(Me, key)
    End Function


    ''' <summary>
    ''' Finds the lowest order from 1 to Count that no branch uses and, if there is one, gives setBr
    ''' an order only when setBr's order is 0. For example, orders 1, 2, 0 with setBr third: 3 is
    ''' free and maxOrder is 2, so setBr gets 3. With all orders 0, 1 is free and maxOrder is 0, so
    ''' setBr gets 1.
    ''' </summary>
    Public Sub SortByOrder(Optional setBr As Branch = Nothing)
        Dim br As Branch = Nothing
        Dim itembrs As New SortedList(Of Integer, Integer)
        Dim maxOrder As Integer = 0
        For Each br In Me
            ' Orders are indexed by branch key, and ContainsValue below tests whether an order
            ' number is already in use.
            itembrs.Add(br.Key, br.Order)
            If maxOrder < br.Order Then
                maxOrder = br.Order
            End If
        Next

        ' If every order from 1 to Count is taken, setBr is left unchanged.
        For i As Integer = 1 To Count
            If itembrs.ContainsValue(i) = False Then
                If setBr IsNot Nothing AndAlso setBr.Order = 0 Then
                    If maxOrder = 0 Then
                        setBr.Order = i
                    Else
                        'maxOrderが前に設定されている
                        setBr.Order = maxOrder + 1
                    End If
                End If
                Exit For
            End If
        Next
    End Sub

    Public Sub DisposeItems()
        If disposed = False Then
            For Each item As Branch In items
                ' The shape reference is cleared before Dispose; the loop is skipped once the
                ' collection is disposed, and items stay in the collection.
                item.Shape = Nothing
                item.Dispose()
            Next
        End If
    End Sub

End Class
