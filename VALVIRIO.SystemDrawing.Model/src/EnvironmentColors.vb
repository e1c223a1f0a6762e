' Holds four display colors with defaults and tracks unsaved changes by comparing a text snapshot
' of their ARGB values with the current values. The constructor applies the defaults and then
' takes the snapshot, so a new instance starts out saved.
Imports System.Drawing

Public Class EnvironmentColors
    Public NonEditCellBack As Color
    Public PointTableChoiceBorder As Color
    Public PointsGoodFore As Color  '機器自身がピッタリ接続している場合
    Public PointsBadFore As Color  '機器自身がピッタリ接続していない場合
    Protected saveMemberTexts As String = Nothing
    Public Sub New()
        Me.Reset()
        ' The snapshot is taken after Reset, so a fresh instance reads Saved = True.
        saveMemberTexts = Me.GetMemberTexts
    End Sub
    Public Sub Reset()
        NonEditCellBack = Color.FromArgb(230, 230, 230)
        PointTableChoiceBorder = Color.FromArgb(255, 128, 255)
        PointsGoodFore = Color.Blue
        PointsBadFore = Color.Red
    End Sub
    ''' <summary>
    ''' Writes one ARGB integer per line in field order, so any change to one of the four colors
    ''' changes this text.
    ''' </summary>
    Protected Function GetMemberTexts() As String
        Dim st As String = NonEditCellBack.ToArgb.ToString & System.Environment.NewLine _
        & PointTableChoiceBorder.ToArgb.ToString & System.Environment.NewLine _
        & PointsGoodFore.ToArgb.ToString & System.Environment.NewLine _
        & PointsBadFore.ToArgb.ToString & System.Environment.NewLine
        Return st
    End Function
    Public Property Saved() As Boolean
        Get
            Return GetMemberTexts() = saveMemberTexts
        End Get
        Set(ByVal value As Boolean)
            ' True records the current colors as saved; False clears the snapshot so Saved reads
            ' False until it is set True again.
            If value Then
                saveMemberTexts = Me.GetMemberTexts
            Else
                saveMemberTexts = Nothing
            End If
        End Set
    End Property
    Public Function Clone() As EnvironmentColors
        ' The snapshot field is copied as well, so the clone reports the same Saved state as this
        ' instance.
        Return DirectCast(Me.MemberwiseClone, EnvironmentColors)
    End Function
    Public Sub Import(ByVal sourceColors As EnvironmentColors)
        ' Only the colors are copied, so afterwards Saved compares the imported colors with this
        ' instance's own snapshot.
        NonEditCellBack = sourceColors.NonEditCellBack
        PointTableChoiceBorder = sourceColors.PointTableChoiceBorder
        PointsGoodFore = sourceColors.PointsGoodFore
        PointsBadFore = sourceColors.PointsBadFore
    End Sub
End Class
