''' <summary>
''' Handler signature used only inside this assembly, taking a sender and plain EventArgs.
''' </summary>
Friend Delegate Sub CollectionBaseEventHandler(ByVal sender As Object, ByVal e As EventArgs)
