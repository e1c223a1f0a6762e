''' <summary>
''' 立ち上り管の種類
''' </summary>
Public Enum RISER_TYPE_ENUM
    ''' <summary>
    ''' Rise, Middle and Descent count 0 to 2 in this order; Null is pinned at -1.
    ''' </summary>
    Rise
    Middle
    Descent
    Ventilator  ' not set by this program's data
    Null = -1   'VRフロー、ペア用
End Enum
