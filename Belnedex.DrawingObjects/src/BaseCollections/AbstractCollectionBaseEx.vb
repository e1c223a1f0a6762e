' Declares a key enum whose only member is None (0), and a collection event delegate with the
' usual sender and EventArgs signature.
Namespace BaseCollections

    Public Enum ObjectItemKey As Integer
        None
    End Enum

    Public Delegate Sub CollectionBaseEventHandler(ByVal sender As Object, ByVal e As EventArgs)

End Namespace
