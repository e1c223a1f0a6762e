' Holds four colors with defaults set by Reset, and tracks whether they changed. Saved compares a
' text snapshot of their ARGB values with the snapshot taken at construction or when Saved was
' last set True.
Imports VALVIRIO.SystemDrawing
Namespace Global.Belsara
Class EnvironmentColors
    Public NonEditCellBack As Color
    Public PointTableChoiceBorder As Color
    Public PointsGoodFore As Color
    Public PointsBadFore As Color
    Protected saveMemberTexts As String = Nothing

    Sub New()
        Reset()
        ' The snapshot is taken after Reset, so a new instance reports Saved as True.
        saveMemberTexts = GetMemberTexts()
    End Sub

    Public Sub Reset()
        NonEditCellBack = Color.FromArgb(230, 230, 230)
        PointTableChoiceBorder = Color.FromArgb(255, 128, 255)
        PointsGoodFore = Color.Blue
        PointsBadFore = Color.Red
    End Sub

    Protected Function GetMemberTexts() As String
        ' Each color becomes its ARGB integer on its own line, so Color.Red gives -65536. A named
        ' color and an equal FromArgb color therefore compare as unchanged.
        Return NonEditCellBack.ToArgb.ToString & Environment.NewLine _
             & PointTableChoiceBorder.ToArgb.ToString & Environment.NewLine _
             & PointsGoodFore.ToArgb.ToString & Environment.NewLine _
             & PointsBadFore.ToArgb.ToString & Environment.NewLine

    End Function

    Public Property Saved() As Boolean
        Get
            Return GetMemberTexts() = saveMemberTexts
        End Get
        Set(ByVal value As Boolean)
            If value Then
                saveMemberTexts = GetMemberTexts()
            Else
                ' GetMemberTexts never returns Nothing, so Saved stays False until it is set True
                ' again.
                saveMemberTexts = Nothing
            End If
        End Set
    End Property

    Public Function Clone() As EnvironmentColors
        ' Color is a structure, so the copy's colors are independent, and the copy starts with the
        ' same saved snapshot.
        Return CType(MemberwiseClone(), EnvironmentColors)
    End Function

    ''' <summary>
    ''' Only the colors are copied and the snapshot is kept, so Saved turns False if any imported
    ''' value differs.
    ''' </summary>
    Public Sub Import(ByVal sourceColors As EnvironmentColors)
        NonEditCellBack = sourceColors.NonEditCellBack
        PointTableChoiceBorder = sourceColors.PointTableChoiceBorder
        PointsGoodFore = sourceColors.PointsGoodFore
        PointsBadFore = sourceColors.PointsBadFore
    End Sub
End Class
End Namespace
