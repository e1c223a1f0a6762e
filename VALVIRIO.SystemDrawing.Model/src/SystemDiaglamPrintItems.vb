''' <summary>
''' Keyed collection of print pages for a document; CreateItem builds each new item, and Add(text)
''' returns it typed.
''' </summary>
Public Class SystemDiaglamPrintItems
    Inherits DocumentDataCountKeyCollectionBase(Of SystemDiaglamPrintItems, SystemDiaglamPrintItem)

    Public Sub New(document As Document)
        MyBase.New(document)

    End Sub

    Public Shadows Function Add(text As String) As SystemDiaglamPrintItem
        Return MyBase.Add(text)
    End Function

    Protected Overrides Function CreateItem(key As Integer) As Object
        Return New SystemDiaglamPrintItem(Me, key)
    End Function

End Class
