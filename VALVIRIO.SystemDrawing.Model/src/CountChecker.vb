''' <summary>
''' CountChecker tallies Decimal keys two ways at once. A dictionary holds one count per distinct
''' key, and a list keeps every registration (key, data, param) in call order. AddItem writes to
''' both, and DeleteItem removes from both, so a key's count always equals its number of
''' registrations in the list. The Count, TotalValue and TotalKey queries read only the dictionary.
''' The GetObject queries walk only the ordered list.
''' </summary>
Public Class CountChecker

    ''' <summary>
    ''' Keys match by Decimal value, so 2.5 and 2.50 share one entry and one count. A key is only
    ''' removed by DeleteItem, so counts here are never 0.
    ''' </summary>
    Private dataCountDic As New Dictionary(Of Decimal, Integer)
    ''' <summary>
    ''' Duplicates stay as separate entries in call order. This ordering is what the index arguments
    ''' of the GetObject methods count through.
    ''' </summary>
    Private registDataList As New List(Of RegistData)

    Public Sub New()
        dataCountDic.Clear()
        registDataList.Clear()
    End Sub

    Public Class RegistData

        ''' <summary>KeyValue</summary>
        Public Property Key As Decimal
        ''' <summary>検索し目的となるデータ</summary>
        Public Property Data As Object
        ''' <summary>検索し目的になるデータのKey または ObjectId</summary>
        Public Property Param As Integer

        ''' <summary>
        ''' Only the reference held in obj is stored. Reassigning the caller's variable after this
        ''' call does not change Data.
        ''' </summary>
        Public Sub New(ByVal key As Decimal, ByRef obj As Object, ByVal param As Integer)
            Me.Key = key
            Me.Data = obj
            Me.Param = param
        End Sub
    End Class


    ''' <summary>
    ''' CheckerにKeyValueとその値が存在する件数
    ''' </summary>
    ''' <param name="key">KeyValue</param>
    ''' <param name="obj">検索目的となるオブジェクト</param>
    ''' <param name="param">検索目的となるオブジェクトに関連する値</param>
    ''' <returns>登録した項目数</returns>
    Public Function AddItem(ByVal key As Decimal, Optional ByRef obj As Object = Nothing, Optional ByVal param As Integer = 0) As Integer

        ' Each call adds a registration, so repeated keys are counted, not rejected. Adding 2.5
        ' three times returns 1, then 2, then 3.
        If dataCountDic.ContainsKey(key) Then
            dataCountDic(key) += 1 'キーが含まれていれば カウントアップ
        Else
            dataCountDic.Add(key, 1) 'キーが含まない場合、1を設定
        End If

        '登録データ一覧に追加
        Dim registData As New RegistData(key, obj, param)
        ' Every call is kept in order, including duplicates. GetObject methods count positions in
        ' this list.
        registDataList.Add(registData)

        ' The result is the key's count after this call, so 1 means the key was new.
        Return dataCountDic(key)
    End Function

    ''' <summary>
    ''' CheckerからKeyValueを削除する
    ''' </summary>
    ''' <param name="key">KeyValue</param>
    ''' <returns>削除した場合True; KeyValueの一致する項目がなければFalse</returns>
    Public Function DeleteItem(ByVal key As Decimal) As Boolean

        ' A counted key loses its count and its registrations here, so GetObject methods no
        ' longer find them.
        If dataCountDic.ContainsKey(key) Then

            dataCountDic.Remove(key)
            ' All registrations for the key go at once. Three adds of 2.5 vanish together, and a
            ' later AddItem(2.5) starts again at 1.
            registDataList.RemoveAll(Function(registData) registData.Key = key)
            Return True

        Else
            ' Registrations are collected first and removed afterward, because removing them while
            ' enumerating the same list would throw.
            Dim targetList As New List(Of RegistData)

            For Each registData As RegistData In registDataList
                If registData.Key = key Then
                    targetList.Add(registData)
                End If
            Next

            For Each registData As RegistData In targetList
                registDataList.Remove(registData)
            Next

            ' False means the key had no count. It does not report whether the scan above removed
            ' any registrations.
            Return False
        End If
    End Function

    ''' <summary>
    ''' 一致するKeyValueが登録されているか
    ''' </summary>
    ''' <param name="key">KeyValue</param>
    ''' <returns>登録されていればTrue</returns>
    Public Function ContainItem(ByVal key As Decimal) As Boolean
        ' A key stays present from its first AddItem until DeleteItem, however many times it was
        ' added.
        Return dataCountDic.ContainsKey(key)
    End Function

#Region " === KeyValueで項目数を取得 === "

    ''' <summary>
    ''' These methods count distinct keys, not registrations. Equal returns only 0 or 1. Keys 1
    ''' (twice) and 3 (once) give GetCountOrOver(1) = 2.
    ''' </summary>
    Public Function GetCountEqual(key As Decimal) As Integer
        Return dataCountDic.Where(Function(item) item.Key = key).Count
    End Function
    Public Function GetCountOver(key As Decimal) As Integer
        ' Each query scans every distinct key, so its cost grows with the number of keys, not
        ' registrations.
        Return dataCountDic.Where(Function(item) item.Key > key).Count
    End Function
    Public Function GetCountOrOver(key As Decimal) As Integer
        Return dataCountDic.Where(Function(item) item.Key >= key).Count
    End Function
    Public Function GetCountUnder(key As Decimal) As Integer
        Return dataCountDic.Where(Function(item) item.Key < key).Count
    End Function
    Public Function GetCountOrUnder(key As Decimal) As Integer
        Return dataCountDic.Where(Function(item) item.Key <= key).Count
    End Function
    ''' <summary>
    ''' The bounds are whole numbers compared against Decimal keys. OrRange includes both ends, and
    ''' Range excludes both.
    ''' </summary>
    Public Function GetCountOrRange(key1 As Integer, key2 As Integer) As Integer
        ' The Integer bounds widen to Decimal. OrRange(1, 3) counts keys 1, 1.5 and 3 but not 3.5.
        ' If key1 is greater than key2, the result is 0.
        Return dataCountDic.Where(Function(item) item.Key >= key1 AndAlso item.Key <= key2).Count
    End Function
    Public Function GetCountRange(key1 As Integer, key2 As Integer) As Integer
        ' With keys 1, 2 and 3, Range(1, 3) counts only key 2.
        Return dataCountDic.Where(Function(item) item.Key > key1 AndAlso item.Key < key2).Count
    End Function

#End Region

#Region " === KeyValueで個数を取得 === "

    ''' <summary>
    ''' These methods sum registration counts. Keys 1 (twice) and 3 (once) give
    ''' GetTotalValueOrOver(1) = 3.
    ''' </summary>
    Public Function GetTotalValueEqual(key As Decimal) As Integer
        ' Assigning to the function name sets its return value. Starting at 0 makes a miss return
        ' 0, not an error.
        GetTotalValueEqual = 0
        For Each item As KeyValuePair(Of Decimal, Integer) In dataCountDic
            If item.Key = key Then
                ' Keys are unique, so at most one entry adds. The result equals the value AddItem
                ' last returned for this key.
                GetTotalValueEqual += item.Value
            End If
        Next
    End Function
    Public Function GetTotalValueOver(key As Decimal) As Integer
        GetTotalValueOver = 0
        For Each item As KeyValuePair(Of Decimal, Integer) In dataCountDic
            If item.Key > key Then
                ' With keys 1 (twice), 2 (once) and 3 (four times), Over(1) sums 1 + 4 = 5.
                GetTotalValueOver += item.Value
            End If
        Next
    End Function
    Public Function GetTotalValueOrOver(key As Decimal) As Integer
        GetTotalValueOrOver = 0
        For Each item As KeyValuePair(Of Decimal, Integer) In dataCountDic
            If item.Key >= key Then
                GetTotalValueOrOver += item.Value
            End If
        Next
    End Function
    Public Function GetTotalValueUnder(key As Decimal) As Integer
        GetTotalValueUnder = 0
        For Each item As KeyValuePair(Of Decimal, Integer) In dataCountDic
            If item.Key < key Then
                GetTotalValueUnder += item.Value
            End If
        Next
    End Function
    Public Function GetTotalValueOrUnder(key As Decimal) As Integer
        GetTotalValueOrUnder = 0
        For Each item As KeyValuePair(Of Decimal, Integer) In dataCountDic
            If item.Key <= key Then
                GetTotalValueOrUnder += item.Value
            End If
        Next
    End Function
    ''' <summary>
    ''' Integer bounds again. Key 2.5 added twice gives OrRange(2, 3) = 2, while OrRange(3, 3) = 0.
    ''' </summary>
    Public Function GetTotalValueOrRange(key1 As Integer, key2 As Integer) As Integer
        GetTotalValueOrRange = 0
        For Each item As KeyValuePair(Of Decimal, Integer) In dataCountDic
            If item.Key >= key1 AndAlso item.Key <= key2 Then
                GetTotalValueOrRange += item.Value
            End If
        Next
    End Function
    ''' <summary>
    ''' Both ends are excluded. Keys 1 (twice) and 2 (once) give Range(1, 3) = 1.
    ''' </summary>
    Public Function GetTotalValueRange(key1 As Integer, key2 As Integer) As Integer
        GetTotalValueRange = 0
        For Each item As KeyValuePair(Of Decimal, Integer) In dataCountDic
            If item.Key > key1 AndAlso item.Key < key2 Then
                GetTotalValueRange += item.Value
            End If
        Next
    End Function

#End Region

#Region " === KeyValueで項目数×KeyValueの合計を取得 === "

    ''' <summary>
    ''' These methods weight each key by its count. Keys 1 (twice) and 3 (once) give
    ''' GetTotalKeyOrOver(1) = 1*2 + 3*1 = 5.
    ''' </summary>
    Public Function GetTotalKeyEqual(key As Decimal) As Decimal
        GetTotalKeyEqual = 0
        For Each item As KeyValuePair(Of Decimal, Integer) In dataCountDic
            If item.Key = key Then
                ' The multiplication is done in Decimal, so key 2.5 added four times contributes
                ' exactly 10.0.
                GetTotalKeyEqual += item.Key * item.Value
            End If
        Next
    End Function
    Public Function GetTotalKeyOver(key As Decimal) As Decimal
        GetTotalKeyOver = 0
        For Each item As KeyValuePair(Of Decimal, Integer) In dataCountDic
            If item.Key > key Then
                ' With keys 1 (twice) and 3 (once), Over(1) skips key 1 and returns 3.
                GetTotalKeyOver += item.Key * item.Value
            End If
        Next
    End Function
    Public Function GetTotalKeyOrOver(key As Decimal) As Decimal
        GetTotalKeyOrOver = 0
        For Each item As KeyValuePair(Of Decimal, Integer) In dataCountDic
            If item.Key >= key Then
                GetTotalKeyOrOver += item.Key * item.Value
            End If
        Next
    End Function
    Public Function GetTotalKeyUnder(key As Decimal) As Decimal
        GetTotalKeyUnder = 0
        For Each item As KeyValuePair(Of Decimal, Integer) In dataCountDic
            ' With keys 1 (twice), 2 (once) and 3 (once), Under(3) gives 1*2 + 2*1 = 4.
            If item.Key < key Then
                GetTotalKeyUnder += item.Key * item.Value
            End If
        Next
    End Function
    Public Function GetTotalKeyOrUnder(key As Decimal) As Decimal
        GetTotalKeyOrUnder = 0
        For Each item As KeyValuePair(Of Decimal, Integer) In dataCountDic
            If item.Key <= key Then
                GetTotalKeyOrUnder += item.Key * item.Value
            End If
        Next
    End Function
    ''' <summary>
    ''' These bounds are Decimal, unlike the count and value ranges. OrRange(0.5, 2.5) with keys 1
    ''' (twice) and 2.5 (once) gives 2 + 2.5 = 4.5.
    ''' </summary>
    Public Function GetTotalKeyOrRange(key1 As Decimal, key2 As Decimal) As Decimal
        GetTotalKeyOrRange = 0
        For Each item As KeyValuePair(Of Decimal, Integer) In dataCountDic
            If item.Key >= key1 AndAlso item.Key <= key2 Then
                GetTotalKeyOrRange += item.Key * item.Value
            End If
        Next
    End Function
    Public Function GetTotalKeyRange(key1 As Decimal, key2 As Decimal) As Decimal
        GetTotalKeyRange = 0
        For Each item As KeyValuePair(Of Decimal, Integer) In dataCountDic
            ' Range(1, 3) with keys 1, 2 (twice) and 3 leaves only 2*2 = 4.
            If item.Key > key1 AndAlso item.Key < key2 Then
                GetTotalKeyRange += item.Key * item.Value
            End If
        Next
    End Function

#End Region

#Region " === index個目のオブジェクトを取得 === "
    ''' <summary>
    ''' The index is zero-based in registration order, and a negative index acts as 0. Nothing is
    ''' returned past the end or when the list is empty.
    ''' </summary>
    Public Function GetObject(Optional index As Integer = 0) As Object
        ' Each registration takes one step of the index. With A, B and C registered, index 2
        ' returns C.
        For Each item As RegistData In registDataList
            If index <= 0 Then
                ' Data is Nothing when AddItem was called without obj. That result cannot be told
                ' apart from running past the end.
                Return item.Data
            End If
            index -= 1
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' The index counts only matching registrations. With key 2 registered as A, B, C, index 1
    ''' returns B.
    ''' </summary>
    Public Function GetObjectEqual(key As Decimal, Optional index As Integer = 0) As Object
        For Each item As RegistData In registDataList
            If item.Key = key Then
                If 0 >= index Then
                    Return item.Data
                End If
                index -= 1
            End If

        Next
        Return Nothing
    End Function
    Public Function GetObjectOver(key As Decimal, Optional index As Integer = 0) As Object
        For Each item As RegistData In registDataList
            ' The index counts only entries that pass the filter. With (1,A), (3,B), (2,C)
            ' registered, GetObjectOver(1, 1) skips A and returns C.
            If item.Key > key Then
                If 0 >= index Then
                    Return item.Data
                End If
                index -= 1
            End If

        Next
        Return Nothing
    End Function
    Public Function GetObjectOrOver(key As Decimal, Optional index As Integer = 0) As Object
        For Each item As RegistData In registDataList
            ' With (1,A), (3,B), (2,C) registered, GetObjectOrOver(2) returns B, the first entry
            ' in registration order whose key is 2 or more.
            If item.Key >= key Then
                If 0 >= index Then
                    Return item.Data
                End If
                index -= 1
            End If

        Next
        Return Nothing
    End Function

    Public Function GetObjectUnder(key As Decimal, Optional index As Integer = 0) As Object
        For Each item As RegistData In registDataList
            ' Order follows registration, not key size. With (3,A), (1,B), (0,C) registered,
            ' GetObjectUnder(2) returns B.
            If item.Key < key Then
                If 0 >= index Then
                    Return item.Data
                End If
                index -= 1
            End If

        Next
        Return Nothing
    End Function
    Public Function GetObjectOrUnder(key As Decimal, Optional index As Integer = 0) As Object
        For Each item As RegistData In registDataList
            ' With (3,A), (2,B) registered, GetObjectOrUnder(2) returns B and GetObjectOrUnder(2,
            ' 1) returns Nothing.
            If item.Key <= key Then
                If 0 >= index Then
                    Return item.Data
                End If
                index -= 1
            End If

        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike the other lookups, the data is returned through CInt. The result is 0 when nothing
    ''' matches, so a miss cannot be told from stored data of 0.
    ''' </summary>
    Public Function GetObjectOrRange(key1 As Decimal, key2 As Decimal, Optional index As Integer = 0) As Integer
        For Each item As RegistData In registDataList
            ' Both bounds are inclusive. With (1,A), (2,B), (3,C) registered, OrRange(1, 3, 2)
            ' returns C converted by CInt.
            If item.Key >= key1 AndAlso item.Key <= key2 Then
                If 0 >= index Then
                    ' CInt turns Nothing into 0, rounds a stored 2.5 Double to 2 by banker's
                    ' rounding, and throws InvalidCastException for data that cannot convert.
                    Return CInt(item.Data)
                End If
                index -= 1
            End If

        Next
        Return 0
    End Function

    Public Function GetObjectRange(key1 As Decimal, key2 As Decimal, Optional index As Integer = 0) As Integer
        For Each item As RegistData In registDataList
            ' Both bounds are exclusive. With keys 1, 2 and 3 registered, only the key 2 entry can
            ' be returned for Range(1, 3).
            If item.Key > key1 AndAlso item.Key < key2 Then
                If 0 >= index Then
                    Return CInt(item.Data)
                End If
                index -= 1
            End If

        Next
        Return 0
    End Function
#End Region

End Class
