''' <summary>
''' Date classes: None is 0, System is 1 and Input is 2. The brackets let the member be named
''' System.
''' </summary>
Public Enum DateClassKeys
    None = 0
    [System] = 1
    Input = 2
End Enum
