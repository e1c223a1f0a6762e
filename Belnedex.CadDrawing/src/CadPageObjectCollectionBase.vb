' A List of CadPage objects with a linear lookup by ObjectId.
Imports System
Imports System.Collections.Generic

Imports Teigha.DatabaseServices

''' <summary>
''' CADページの要素のコレクションを表します
''' </summary>
<Serializable()> _
Public Class CadPageObjectCollectionBase(Of TItem As CadPageObjectBase) : Inherits List(Of TItem)

    Public Sub New()
    End Sub

    Friend Function ObjectIdOf(objId As ObjectId) As TItem
        Dim result As TItem = Nothing
        For Each item As TItem In Me
            ' Returns the first item whose id equals objId, or Nothing if none does. A null objId
            ' matches the first item still holding a null id, such as one that has been disposed.
            If item.ObjectId = objId Then
                result = item
                Exit For
            End If
        Next
        Return result
    End Function

End Class
