' Holds the ball valves of one tubing system and creates BallValve items bound to it. The tubing
' system reference is excluded from serialization, and DisposeItems clears each valve's shape
' before disposing the valve.
Option Strict On
Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.Primitive

<Serializable()> _
Public Class BallValves
    Inherits SpgDocumentCountKeyCollectionBase(Of BallValves, BallValve)
    ''' <summary>
    ''' Each valve reaches its page and tubes through this reference; being NonSerialized, it is not
    ''' carried through serialization.
    ''' </summary>
    <NonSerialized()> _
    Private _ts As TubingSystem = Nothing

    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(document)
        _objectType = ObjectTypeKeys.ボールバルブ
        _ts = ts
    End Sub
    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
    End Property

    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New BallValve(Me, key)
    End Function

    ''' <summary>
    '''子要素の破棄
    ''' </summary>
    Public Sub DisposeItems()
        If disposed = False Then
            ' Skipped once the collection is disposed; items stay in the collection after being
            ' disposed.
            For Each item As BallValve In items
                item.Shape = Nothing
                item.Dispose()
            Next
        End If
    End Sub

End Class
