''' <summary>
''' Message IDs for ResourceUtility.GetString, used by SPGDSSdoWrapper. An ID with no entry in
''' the language resource gives an empty text.
''' </summary>
Public Class MessageManager

    Public Class Message
        Public Const OutdoorUnit_Exists As String = "OutdoorUnit_Exists"
        Public Const ReadElevation_AllFloor As String = "ReadElevation_AllFloor"
        Public Const InDoorSide_Single_FS_Error As String = "InDoorSide_Single_FS_Error"
        Public Const Indoorunit_Have_Pmvkit As String = "Indoorunit_Have_Pmvkit"
        Public Const Indoor_Pmv_Incombinations As String = "Indoor_Pmv_Incombinations"
        Public Const No_Pipe As String = "No_Pipe"
        Public Const HJ_FS_Error As String = "HJ_FS_Error"
        Public Const No_Tube As String = "No_Tube"
    End Class

End Class
