''' <summary>
''' Refrigerant types with codes 201 to 203, and None at -1.
''' </summary>
Public Enum RefrigerantTypeKeys
    None = -1
    R410A = 201
    R32 = 202
    R454B = 203
End Enum
