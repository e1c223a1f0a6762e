''' <summary>
''' 設計条件コレクション
''' </summary>
Public Class DesignConditions
    Inherits CountKeyCollectionBase(Of DesignConditions, DesignCondition)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Each created condition receives this collection as its owner, along with the given integer
    ''' key.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New DesignCondition(Me, key)
    End Function
End Class
