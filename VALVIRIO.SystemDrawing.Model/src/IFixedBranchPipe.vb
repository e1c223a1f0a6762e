''' <summary>
''' Exposes only the model name of a fixed branch pipe.
''' </summary>
Public Interface IFixedBranchPipe
    ReadOnly Property ModelName As String
End Interface
