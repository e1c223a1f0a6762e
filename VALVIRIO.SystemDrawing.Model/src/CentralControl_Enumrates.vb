' Declares shared nested types for CentralControl: a structure that pairs a unit object with its
' address and group-member flag, plus enumerations of system, TCC-link and context kinds, with no
' logic.
Partial Public Class CentralControl
    Public Structure AddressCheck
        Public UnitObject As Object
        Public Address As String
        Public IsGroupMember As Boolean
    End Structure

    Public Enum SystemTypes
        None
        TubingSystem
        Ventilator
        ERVKit
    End Enum

    ''' <summary>
    ''' Unlike SystemTypes, this has no None member, so its default zero value is TubingSystem.
    ''' </summary>
    Public Enum CADTCCLinkType
        TubingSystem
        Ventilator
        ERVKit
    End Enum

    Public Enum ContextType
        None
        Attachment
        Contoller
        Manager
        TCCLinkedContoller
        JoinWithRS485
        Thumbnail
        ThumbnailGroups
        ContainSmartCompliantManagers
        ThumbnailGroupsAndContainSmartCompliantManagers
        InterfaceOnly
        ' Controller kinds that GetCntrAdrsSetting accepts from GetContextMenu.
        CNTTCC
        CNTLLC
        CNTDIC
        CNTBMS
        CntMngSK40
        CntMngSK50
        CntMngSK60
        CntMngSK70
    End Enum


End Class
