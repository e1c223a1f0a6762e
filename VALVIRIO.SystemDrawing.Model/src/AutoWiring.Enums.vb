' Holds AutoWiring's nested enums for rooting types, rooting directions and line mark shapes, and
' a factory whose overloads wrap an indoor unit, ventilator or ERV kit in AutoWiringTarget as
' IAutoWiringTarget.
Partial Public Class AutoWiring

    Public Enum RootingTypes

        Left
        LeftToRight
        Right
    End Enum

    ''' <summary>
    ''' Protected, so only AutoWiring and classes derived from it can use this enum.
    ''' </summary>
    Protected Enum RootingDirection
        None
        All
        Horizontal
        Vertical
    End Enum

    Public Enum LineMarkType
        Horizontal
        Vertical
        Slash
    End Enum

End Class

Public Class AutoWiringTargetFactory
    ''' <summary>
    ''' The argument's compile-time type picks the overload, and with it the wrapper's type
    ''' argument.
    ''' </summary>
    Public Shared Function Create(taregt As IndoorUnit) As IAutoWiringTarget
        Return New AutoWiringTarget(Of IndoorUnit)(taregt)
    End Function

    Public Shared Function Create(taregt As Ventilator) As IAutoWiringTarget
        Return New AutoWiringTarget(Of Ventilator)(taregt)
    End Function

    Public Shared Function Create(taregt As ERVKit) As IAutoWiringTarget
        Return New AutoWiringTarget(Of ERVKit)(taregt)
    End Function
End Class
