''' <summary>
''' 余白を表現するための構造体
''' </summary>
<Serializable()> _
Public Structure SdoMargins

    ''' <summary>
    ''' 左方向の余白
    ''' </summary>
    Public Left As Double
    ''' <summary>
    ''' 右方向の余白
    ''' </summary>
    Public Right As Double
    ''' <summary>
    ''' 上方向の余白
    ''' </summary>
    Public Top As Double
    ''' <summary>
    ''' 下方向の余白
    ''' </summary>
    Public Bottom As Double

    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <param name="left">左方向の余白</param>
    ''' <param name="right">右方向の余白</param>
    ''' <param name="top">上方向の余白</param>
    ''' <param name="bottom">下方向の余白</param>
    Public Sub New(ByVal left As Double, _
                   ByVal right As Double, _
                   ByVal top As Double, _
                   ByVal bottom As Double)
        ' The arguments are ordered left, right, top, bottom, so callers must not pass them in
        ' left, top, right, bottom order.
        MyClass.New()
        Me.Left = left
        Me.Right = right
        Me.Top = top
        Me.Bottom = bottom
    End Sub

    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <param name="margins">余白</param>
    Public Sub New(ByVal margins As SdoMargins)
        ' Copies all four margins from another instance.
        MyClass.New()
        Me.Left = margins.Left
        Me.Right = margins.Right
        Me.Top = margins.Top
        Me.Bottom = margins.Bottom
    End Sub

    ''' <summary>
    ''' 余白情報が有効な値ではない場合、Trueを返します。
    ''' </summary>
    ''' <returns>結果</returns>
    Public Function IsEmpty() As Boolean
        ' Empty only when all four margins are exactly zero. Negative margins count as not
        ' empty.
        If Left <> 0 OrElse Right <> 0 OrElse Top <> 0 OrElse Bottom <> 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 左右の余白の合計を取得します。
    ''' </summary>
    ''' <value>合計値</value>
    ''' <returns>合計値</returns>
    Public ReadOnly Property TotalWidth() As Double
        Get
            ' For example, a left margin of 10 and a right margin of 15 give 25.
            Return Left + Right
        End Get
    End Property

    ''' <summary>
    ''' 上下の余白の合計を取得します。
    ''' </summary>
    ''' <value>合計値</value>
    ''' <returns>合計値</returns>
    Public ReadOnly Property TotalHeight() As Double
        Get
            Return Top + Bottom
        End Get
    End Property

    ''' <summary>
    ''' 現在のインスタンスを表す文字列を返します。
    ''' </summary>
    ''' <returns>文字列表現</returns>
    Public Overrides Function ToString() As String
        Return "Left=" & Left.ToString & ", " & _
               "Right=" & Right.ToString & ", " & _
               "Top=" & Top.ToString & ", " & _
               "Bottom=" & Bottom.ToString
    End Function

End Structure
