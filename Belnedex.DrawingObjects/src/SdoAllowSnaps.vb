''' <summary>
''' スナップ点設定クラス
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class SdoAllowSnaps

#Region " メンバー "

    ''' <summary>交点</summary>
    Public IntersectionPoint As Boolean = True

    ''' <summary>角点</summary>
    Public CornerPoint As Boolean = True

    ''' <summary>中点</summary>
    Public MiddlePoint As Boolean = True

    ''' <summary>中心点</summary>
    Public CenterPoint As Boolean = True

    ''' <summary>接続点</summary>
    Public ConnectionPoint As Boolean = True

    ''' <summary>指標点</summary>
    Public LocationPoint As Boolean = True

    ''' <summary>線上点</summary>
    Public OnLinePoint As Boolean = True

    ''' <summary>水平垂直先の接続点</summary>
    Public RightAngleAwayConnectionPoint As Boolean = True

    ''' <summary>極点</summary>
    Public PolePoint As Boolean = True

    ''' <summary>グリッド交点</summary>
    Public GridIntersectionPoint As Boolean = True

    ''' <summary>グリッド線上点</summary>
    Public GridOnLinePoint As Boolean = True

    ''' <summary>円弧2角度スナップ</summary>
    Public Arc2AngleSnap As Boolean = True

#End Region

    ''' <summary>
    ''' スナップの設定
    ''' </summary>
    ''' <param name="snapTypes"></param>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub SetAllowSnap(ByVal snapTypes As SdoSnapTypes, ByVal value As Boolean)

        ' Each listed snap type writes exactly one flag, and no two cases write the same flag, so
        ' a call changes at most one setting. Every flag starts True, so only a call with value
        ' False moves a setting away from its default.
        Select Case snapTypes
            Case SdoSnapTypes.交点
                Me.IntersectionPoint = value
            ' 端点 sets the CornerPoint field.
            Case SdoSnapTypes.端点
                Me.CornerPoint = value
            Case SdoSnapTypes.中点
                Me.MiddlePoint = value
            Case SdoSnapTypes.中心点
                Me.CenterPoint = value
            Case SdoSnapTypes.接続点
                Me.ConnectionPoint = value
            Case SdoSnapTypes.指標点
                Me.LocationPoint = value
            Case SdoSnapTypes.線上点
                Me.OnLinePoint = value
            Case SdoSnapTypes.水平垂直先の接続点
                Me.RightAngleAwayConnectionPoint = value
            Case SdoSnapTypes.極点
                Me.PolePoint = value
            ' The grid cases write their own flags, separate from IntersectionPoint and
            ' OnLinePoint. For example, setting 交点 to False leaves GridIntersectionPoint as it
            ' was.
            Case SdoSnapTypes.グリッド交点
                Me.GridIntersectionPoint = value
            Case SdoSnapTypes.グリッド線上点
                Me.GridOnLinePoint = value
            ' A snap type added later needs both a field and a case here. Without a case it
            ' reaches Case Else and the call has no effect.
            Case SdoSnapTypes.円弧2角度スナップ
                Me.Arc2AngleSnap = value
            ' 線上点_直角 and any value not listed here change no field.
            Case SdoSnapTypes.線上点_直角
            Case Else
        End Select
    End Sub

End Class
