' Exposes four optional properties of an arbitrary object (GroupControl, GroupName,
' RemoteControllers, Shape) through the IAutoWiringTarget interface by reflection. The constructor
' looks up the matching public properties on the target's runtime type once and caches their
' PropertyInfo by name. Each accessor reads or writes through that cache, so the target's own
' property values are always used. When the target lacks a property, getters return a fixed
' fallback and setters do nothing, so callers never have to check which properties exist.
Imports Belnedex.DrawingObjects
Imports System.Reflection

Public Class AutoWiringTarget(Of T)
    Implements IAutoWiringTarget

    ''' <summary>
    ''' Property names looked up by exact, case-sensitive match against the target type's public
    ''' properties.
    ''' </summary>
    Private Const PropertyGroupControl As String = "GroupControl"
    Private Const PropertyGroupName As String = "GroupName"
    Private Const PropertyRemoteControllers As String = "RemoteControllers"
    Private Const PropertyShape As String = "Shape"

    ''' <summary>
    ''' インスタンス
    ''' </summary>
    ''' <remarks></remarks>
    Protected target As T
    ''' <summary>
    ''' Holds only the names actually found on the target; a missing key is how every accessor knows
    ''' to fall back.
    ''' </summary>
    Protected properties As New Dictionary(Of String, PropertyInfo)

    Sub New(ByRef target As T)
        Me.target = target

        ' Each found name is removed from this list, so a type reporting the same name twice (for
        ' example through shadowing) adds only the first match and Dictionary.Add never sees a
        ' duplicate key.
        Dim propList As New List(Of String)({PropertyGroupControl, PropertyGroupName, PropertyRemoteControllers, PropertyShape})
        For Each P As PropertyInfo In target.GetType.GetProperties
            If propList.Contains(P.Name) Then
                properties.Add(P.Name, P)
                propList.Remove(P.Name)
            End If
        Next
    End Sub

    ''' <summary>
    ''' グループコントロール
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GroupControl() As GlobalModule.GroupControlStats Implements IAutoWiringTarget.GroupControl
        Get
            If properties.ContainsKey(PropertyGroupControl) Then
                ' The raw value goes through CInt and then converts implicitly to the enum, so the
                ' target property may be an integer or this enum type.
                Return CInt(properties(PropertyGroupControl).GetValue(target))
            Else
                ' Targets without the property count as individually controlled.
                Return GlobalModule.GroupControlStats.Individual
            End If
        End Get
        Set(value As GlobalModule.GroupControlStats)
            ' Writes to a target lacking the property are silently dropped.
            If properties.ContainsKey(PropertyGroupControl) Then
                properties(PropertyGroupControl).SetValue(target, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' グループ名
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GroupName() As String Implements IAutoWiringTarget.GroupName
        Get
            If properties.ContainsKey(PropertyGroupName) Then
                ' A property that returns Nothing gives String.Empty here.
                Return Convert.ToString(properties(PropertyGroupName).GetValue(target))
            Else
                Return String.Empty
            End If
        End Get
        Set(value As String)
            If properties.ContainsKey(PropertyGroupName) Then
                properties(PropertyGroupName).SetValue(target, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' リモートコントローラー
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property RemoteControllers() As List(Of FixedRemoteController) Implements IAutoWiringTarget.RemoteControllers
        Get
            If properties.ContainsKey(PropertyRemoteControllers) Then
                ' The list comes straight from the target, so changes to it change the target's
                ' data.
                Return CType(properties(PropertyRemoteControllers).GetValue(target), List(Of FixedRemoteController))
            Else
                ' A new empty list on each call; items added to it are not kept anywhere.
                Return New List(Of FixedRemoteController)
            End If
        End Get
    End Property

    ''' <summary>
    ''' 図形
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Shape() As SdoShape Implements IAutoWiringTarget.Shape
        Get
            If properties.ContainsKey(PropertyShape) Then
                Return CType(properties(PropertyShape).GetValue(target), SdoShape)
            Else
                Return Nothing
            End If
        End Get
    End Property

End Class
