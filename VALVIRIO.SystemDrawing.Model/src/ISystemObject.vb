''' <summary>
''' Common view of a system object: an integer key, its type, and its incoming and outgoing items.
''' </summary>
Public Interface ISystemObject

    ReadOnly Property Key As Integer
    ReadOnly Property ObjectType() As ObjectTypeKeys
    ReadOnly Property InItems As ArrayList
    ReadOnly Property OutItems As ArrayList
End Interface
