Partial Class LC_QuotationDialog
    Inherits DialogBase

    Private Enum ButtonType
        none
        OK
        Cancel
        Back
    End Enum

    Private Enum GridColumns As Integer
        IconImage
        DivisionTypeName
    End Enum

    Public Enum CustomCalleds
        [System]
        Button
        Quotation
    End Enum

    Public Enum ChangeStates
        InProcess
        Cancelled
        none
        IndoorUnit
        SplitType
    End Enum
End Class
