' Nested types for the diagram form: a legend text style record and private enums for layer
' owners, context-menu kinds, arrow-key moves and zoom steps.
Partial Public Class InstDiaglam
    Inherits Form

#Region "Local nested Class"

    Public Structure LegendTextInfo
        Dim Value As String
        Dim FontHeight As Single
        Dim Color As Color
        Dim IsBold As Boolean
    End Structure

    ''' <summary>
    ''' WinForm上でのレイヤー
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum LayerOwnerDatas
        ''' <summary>
        ''' Negative, so it stays apart from the background owners numbered from zero.
        ''' </summary>
        System = -1
        BackgroundPicture = 0
        BackgroundCAD = 1
    End Enum

#End Region 'Local nested Class


#Region "Menu関連"

    ''' <summary>
    ''' メニューContext
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum contextMenuKbn
        None
        SelectNone
        ControlWire
        ABLine
        CentralWire
        UserLine
        Image
    End Enum

    Private Enum moveDirectionKeys
        Up
        Down
        Left
        Right
    End Enum

    Private Enum scaleUpDownKeys
        ''' <summary>
        ''' Signed values, so the step direction is the value's sign.
        ''' </summary>
        Down = -1
        Up = 1
    End Enum

#End Region 'Menu関連

End Class
