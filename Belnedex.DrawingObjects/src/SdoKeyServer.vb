' Records which integer keys are in use as a list of inclusive ranges in ascending order, so a
' long run of keys costs one entry. Regist adds a key, either extending an adjacent range or
' joining two ranges that the key bridges. Remove trims or splits the range that holds a key.
' Create picks the key just past the first range and registers it. Regist ignores keys below the
' start key, so that value is the floor for registered keys.
Imports Belnedex.DrawingObjects.Utilities

#Region " SdoKeyServerクラスの定義 "

''' <summary>
''' オブジェクトにキーを割り振るサーバークラスです。
''' </summary>
''' <remarks>キーの重複を避けます。</remarks>
<Serializable()> _
Friend NotInheritable Class SdoKeyServer

#Region " 内部クラス定義 "

    ''' <summary>
    ''' キーの範囲を定義します。
    ''' </summary>
    <Serializable()> _
    Private Class KeyRange

        ''' <summary>
        ''' 開始値を取得・設定します。
        ''' </summary>
        Public StartValue As Integer = 0

        ''' <summary>
        ''' 終了値を取得・設定します。
        ''' </summary>
        Public EndValue As Integer = 0

        ''' <summary>
        ''' オブジェクトを生成します。
        ''' </summary>
        ''' <param name="key">キー値</param>
        Public Sub New(ByVal key As Integer)
            Me.StartValue = key
            Me.EndValue = key
        End Sub

        ''' <summary>
        ''' オブジェクトを生成します。
        ''' </summary>
        ''' <param name="source">コピー元オブジェクト</param>
        Public Sub New(ByVal source As KeyRange)
            Me.StartValue = source.StartValue
            Me.EndValue = source.EndValue
        End Sub

        ''' <summary>
        ''' 指定された値がこのオブジェクトに含まれているかを調べます。
        ''' </summary>
        ''' <param name="key">対象キー値</param>
        ''' <returns>含まれていればTrue</returns>
        Public Function Contains(ByVal key As Integer) As Boolean
            Dim t As Boolean = False
            ' Both bounds are inclusive.
            If Me.StartValue <= key AndAlso key <= Me.EndValue Then
                t = True
            End If
            Return t
        End Function

        ''' <summary>
        ''' キーがレンジか否かを判別します。（SatrtとEndが異なる）
        ''' </summary>
        ''' <returns>レンジならばTrue</returns>
        Public Function IsRange() As Boolean
            Dim t As Boolean = False
            If Me.StartValue <> Me.EndValue Then
                t = True
            End If
            Return t
        End Function

    End Class

#End Region

#Region " メンバー変数の定義 "

    ''' <summary>
    ''' 開始キー値
    ''' </summary>
    Private _startKey As Integer = 0

    ''' <summary>
    ''' キーレンジリスト
    ''' </summary>
    Private _keyRangeList As New List(Of KeyRange)

#End Region

#Region " コンストラクタの定義 "

    ''' <summary>
    ''' オブジェクトを生成します。
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' オブジェクトを生成します。
    ''' </summary>
    ''' <param name="startKey">開始キー値</param>
    Public Sub New(ByVal startKey As Integer)
        Me._startKey = startKey
    End Sub

#End Region

#Region " デストラクタの定義 "
#End Region

#Region " 静的メソッドの定義 "
#End Region

#Region " メンバー関数の定義 "

    ''' <summary>
    ''' 登録されたすべてのキー値を解除し、すべて未使用のキーとします。
    ''' </summary>
    Public Sub Clear()
        Me._keyRangeList.Clear()
    End Sub

    ''' <summary>
    ''' 指定されたSdoKeyServer型オブジェクトをコピーします。
    ''' </summary>
    ''' <param name="source">コピー元SdoKeyServer型オブジェクトを指定します。</param>
    Public Sub Import(ByVal source As SdoKeyServer)
        ' The copy is deep, so later changes on either side stay separate. _startKey is not
        ' copied.
        Me._keyRangeList.Clear()
        If source IsNot Nothing Then
            For i As Integer = 0 To source._keyRangeList.Count - 1
                Me._keyRangeList.Add(New KeyRange(source._keyRangeList(i)))
            Next
        End If
    End Sub

    ''' <summary>
    ''' 指定されたキーを此のオブジェクトに登録します。
    ''' </summary>
    ''' <param name="key">登録するキーを指定します。</param>
    Public Sub Regist(ByVal key As Integer)
        ' 値が範囲外ならば何もしない
        If key < Me._startKey OrElse Int32.MaxValue < key Then
            Return
        End If
        If Me._keyRangeList.Count = 0 Then  ' リストが0ならば必ず登録可能
            Me._keyRangeList.Add(New KeyRange(key))
            Return
        Else
            Dim r As KeyRange = Nothing
            Dim t As Integer = -1
            ' The scan stops at the first range holding key (already registered, and r is set to
            ' Nothing) or at the first range starting above key (t becomes its index). If neither
            ' happens, t stays −1 and r is the last range.
            For i As Integer = 0 To Me._keyRangeList.Count - 1
                r = Me._keyRangeList(i)
                If r.Contains(key) Then ' 与えられた範囲内ならば。。。
                    r = Nothing
                    Exit For
                ElseIf key < r.StartValue Then  ' 範囲外
                    t = i ' 挿入位置を格納
                    Exit For
                End If
            Next
            If r IsNot Nothing Then
                If 0 <= t Then
                    Dim r2 As KeyRange
                    ' 挿入位置を取得
                    If key = r.StartValue - 1 Then
                        ' 一個小さい数値にマッチ
                        If t = 0 Then
                            ' keyRanges.Count=0のケースで登録しているので、t<0には絶対にならないロジック。
                            r.StartValue = key
                        Else
                            ' Key fills a one-value gap between two ranges, so they merge. With
                            ' [1–3] and [5–7], registering 4 sets the first end to 7 and removes
                            ' [5–7].
                            r2 = Me._keyRangeList(t - 1)
                            If key = r2.EndValue + 1 Then
                                r2.EndValue = r.EndValue
                                Me._keyRangeList.RemoveAt(t)
                            Else
                                r.StartValue = key
                            End If
                        End If
                    Else
                        ' 一個小さい数値にマッチせず
                        If t = 0 Then
                            ' Key is not adjacent to range t. It joins the previous range when it
                            ' directly follows that range's end, or else becomes a new single-key
                            ' range at index t, which keeps the list sorted.
                            Me._keyRangeList.Insert(0, New KeyRange(key))
                        Else
                            r2 = Me._keyRangeList(t - 1)
                            If key = r2.EndValue + 1 Then
                                r2.EndValue = key
                            Else
                                Me._keyRangeList.Insert(t, New KeyRange(key))
                            End If
                        End If
                    End If
                Else
                    ' Key lies above every range, so it extends the last range when adjacent or is
                    ' appended otherwise.
                    If key = r.EndValue + 1 Then
                        r.EndValue = key
                    Else
                        Me._keyRangeList.Add(New KeyRange(key))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 指定されたキーをこのオブジェクトから解除します。
    ''' </summary>
    ''' <param name="key">解除するキーを指定します。</param>
    Public Sub Remove(ByVal key As Integer)
        Dim t As Integer = -1
        For i As Integer = 0 To Me._keyRangeList.Count - 1
            If Me._keyRangeList(i).Contains(key) Then
                t = i
                Exit For
            End If
        Next
        If 0 <= t Then
            Dim r As KeyRange = Me._keyRangeList(t)
            ' A single-key range is removed outright; otherwise an end is trimmed or the range is
            ' split. For example, removing 4 from [1–7] leaves [1–3] and [5–7]. A key held by no
            ' range is ignored.
            If r.IsRange Then
                If key = r.StartValue Then
                    r.StartValue = key + 1
                ElseIf key = r.EndValue Then
                    r.EndValue = key - 1
                Else
                    Dim r2 As New KeyRange(r.EndValue)
                    r2.StartValue = key + 1
                    Me._keyRangeList.Insert(t + 1, r2)
                    r.EndValue = key - 1
                End If
            Else
                Me._keyRangeList.RemoveAt(t)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 新しいキーを生成して返します。
    ''' </summary>
    ''' <returns>生成されたキー値</returns>
    Public Function Create() As Integer
        ' With no ranges, or with a first range starting above the start key, the start key itself
        ' is returned. Otherwise the value after the first range's end is returned: [1–3], [5–7]
        ' gives 4, which Regist then merges into [1–7]. Gaps after the first range are never
        ' examined.
        Dim t As Integer = Me._startKey
        If 0 < Me._keyRangeList.Count AndAlso t >= Me._keyRangeList(0).StartValue Then
            t = Me._keyRangeList(0).EndValue + 1
        End If
        Me.Regist(t)
        Return t
    End Function

#End Region

End Class

#End Region
