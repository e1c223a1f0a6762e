' Keeps a string-keyed table of values and converts it to and from one flat byte array. ToBytes
' writes each entry as the key's serialized bytes, an integer length, then the raw bytes. The
' byte-array constructor reads that same layout back through Add, so the two calls round-trip
' entries whose values are byte arrays or Nothing. Add, AddObject and the Item setter all insert
' or overwrite, so each key appears once. Compare and CompareObject check two tables for the same
' keys and element-wise equal values. After Dispose the table reference is cleared, and members
' that read it then throw.
Option Strict On
Option Explicit On
Imports System.Xml.Serialization
Imports Belnedex.DrawingObjects.Utilities
''' <summary>
''' シリアル化するデータを格納するクラスです。
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public NotInheritable Class SdoSerializeData
    Implements IDisposable

#Region "プライベート変数"
    ''' <summary>
    ''' Left out of formatter serialization; in the shown code the entries travel only through
    ''' ToBytes and the byte-array constructor.
    ''' </summary>
    <NonSerialized()> _
    Private _datas As Dictionary(Of String, Object)
    ''' <summary>
    ''' Set by Dispose so that a second call does nothing.
    ''' </summary>
    Private _isDisposed As Boolean
#End Region

#Region "コンストラクタ "
    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        _datas = New Dictionary(Of String, Object)()
    End Sub
    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <param name="bytes">シリアル化するデータへ変換するバイト配列。</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal [bytes] As [Byte]())
        Me.New()

        Dim readIndex As Integer = 0
        If [bytes] IsNot Nothing Then
            ' Each pass reads one entry: the key, a signed length, then that many value bytes. The
            ' loop relies on each SerializeTools read moving readIndex past what it consumed;
            ' otherwise it would never advance.
            While readIndex < [bytes].Length
                Dim key As String = SerializeTools.ToString([bytes], readIndex)
                Dim readLength As Integer = SerializeTools.ToInteger([bytes], readIndex)
                ' A negative length is the -1 marker that ToBytes writes for a value that is not a
                ' byte array, so the key is restored holding Nothing.
                If readLength < 0 Then
                    'nullの場合
                    Add(key, DirectCast(Nothing, [Byte]()))
                Else
                    ' The upper bound is readLength - 1, so a length of 0 gives an empty array,
                    ' kept distinct from Nothing. Example: length 3 at readIndex 10 copies bytes
                    ' 10 to 12 and moves readIndex to 13; a length running past the end makes
                    ' ConstrainedCopy throw.
                    Dim values As [Byte]() = New [Byte](readLength - 1) {}
                    Array.ConstrainedCopy([bytes], readIndex, values, 0, readLength)
                    readIndex += readLength

                    ' A key repeated in the input overwrites the earlier value, so the last
                    ' occurrence wins.
                    Add(key, values)
                End If
            End While
        End If
    End Sub
#End Region

#Region "IDisposable実装"
    ''' <summary>
    ''' インスタンスの破棄を行います。
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Sub Dispose(ByVal disposing As Boolean)
        If Not Me._isDisposed Then
            ' Dropping the reference makes later calls to Count, Contains, Item, Add or ToBytes
            ' throw NullReferenceException.
            Me._datas = Nothing
            Me._isDisposed = True
        End If
    End Sub
    ''' <summary>
    ''' インスタンスのすべてのリソースを解放します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "公開プロパティ"
    ''' <summary>
    ''' 保持しているデータの数を取得します。
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return Me._datas.Count
        End Get
    End Property
#End Region

#Region "公開メソッド"
    ''' <summary>
    ''' 指定されたキーを持つデータがあるかを返します。
    ''' </summary>
    ''' <param name="key">データへアクセスするキー。</param>
    ''' <returns>データがあればTrue。</returns>
    ''' <remarks></remarks>
    Public Function Contains(ByVal key As String) As Boolean
        If Not Me._datas.ContainsKey(key) Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' 指定されたキーを持つデータを取得します。
    ''' </summary>
    ''' <param name="key">データへアクセスするキー。</param>
    ''' <remarks></remarks>
    Default Public Property Item(ByVal key As String) As Object
        Get
            ' A missing key returns Nothing, the same as a key stored with Nothing, so use
            ' Contains to tell them apart; a Nothing key throws from the Dictionary lookup.
            Dim value As Object = Nothing
            If Me._datas.ContainsKey(key) Then
                value = Me._datas(key)
            End If
            Return value
        End Get
        Set(ByVal value As Object)
            ' Uses the same insert-or-overwrite rule as AddObject, so assigning to an existing key
            ' never throws.
            If Me._datas.ContainsKey(key) Then
                Me._datas(key) = value
            Else
                Me._datas.Add(key, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' 値の追加を行います。
    ''' </summary>
    ''' <param name="key">値にアクセスするためのキー。</param>
    ''' <param name="value">追加する値。</param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal key As String, ByVal value As [Byte])
        ' A single byte is stored as a one-element array, so ToBytes writes it with length 1 and
        ' the byte constructor gives it back as a Byte() rather than a Byte.
        Me.AddObject(key, New [Byte]() {value})
    End Sub
    ''' <summary>
    ''' 値の追加を行います。
    ''' </summary>
    ''' <param name="key">値にアクセスするためのキー。</param>
    ''' <param name="value">追加する値。</param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal key As String, ByVal value As [Byte]())
        Me.AddObject(key, value)
    End Sub
    ''' <summary>
    ''' 値の追加を行います。
    ''' </summary>
    ''' <param name="key">値にアクセスするためのキー。</param>
    ''' <param name="value">追加する値。</param>
    ''' <remarks></remarks>
    Public Sub AddObject(ByVal key As String, ByVal value As Object)
        ' Overwrites instead of calling Dictionary.Add directly, which would throw on a duplicate
        ' key.
        If Me._datas.ContainsKey(key) Then
            Me._datas(key) = value
        Else
            Me._datas.Add(key, value)
        End If
    End Sub

    ''' <summary>
    ''' バイト配列へ変換します。
    ''' </summary>
    ''' <returns>変換後のバイト配列。</returns>
    ''' <remarks></remarks>
    Public Function ToBytes() As [Byte]()
        ' Entries go out in the Dictionary's enumeration order; the reader does not depend on that
        ' order because each entry carries its own key.
        Dim values As New List(Of [Byte])()
        For Each pair As KeyValuePair(Of String, Object) In Me._datas
            values.AddRange(SerializeTools.ToBytes(pair.Key))
            ' Only Byte() values keep their contents; any other object type is written with the -1
            ' marker and reads back as Nothing.
            Dim v As [Byte]() = TryCast(pair.Value, [Byte]())
            If v Is Nothing Then
                'nullの場合
                values.AddRange(SerializeTools.ToBytes(-1))
            Else
                ' Example: key "A" holding {7, 8} writes the bytes for "A", then the integer 2,
                ' then 7 and 8.
                values.AddRange(SerializeTools.ToBytes(v.Length))
                values.AddRange(v)
            End If
        Next

        Return values.ToArray()
    End Function

    ''' <summary>
    ''' 第1引数のシリアル化するデータが、第2引数のシリアル化するデータと完全一致するか調べます。
    ''' </summary>
    ''' <param name="a">比較する1つめのシリアル化するデータ。</param>
    ''' <param name="b">比較する2つめのシリアル化するデータ。</param>
    ''' <returns>一致すればTrue。</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function Compare(ByVal a As SdoSerializeData, ByVal b As SdoSerializeData) As Boolean
        Dim result As Boolean = False
        ' When exactly one side is Nothing, neither branch runs and result stays False.
        If (Not a Is Nothing) AndAlso (Not b Is Nothing) Then
            ' Equal counts, plus every key of a being found in b, mean the two key sets are
            ' identical, so b needs no second pass.
            If a.Count = b.Count Then
                result = True
                Dim aEnumerator As Dictionary(Of String, Object).Enumerator = a._datas.GetEnumerator()
                While aEnumerator.MoveNext()
                    Dim pair As KeyValuePair(Of String, Object) = aEnumerator.Current
                    ' Item yields Nothing for a key that b lacks, so Contains is checked
                    ' first and a missing key counts as a mismatch.
                    If (Not b.Contains(pair.Key)) OrElse (Not CompareObject(pair.Value, b(pair.Key))) Then
                        result = False
                        Exit While
                    End If
                End While
            End If

        ElseIf a Is Nothing AndAlso b Is Nothing Then
            result = True
        End If

        Return result
    End Function
    Public Overloads Shared Function CompareObject(ByVal a As Object, ByVal b As Object) As Boolean
        Dim result As Boolean = True
        ' Object.Equals handles both-Nothing, the same reference and equal boxed values such as
        ' two Byte 5s; arrays are compared element by element only when it fails.
        If Not Object.Equals(a, b) Then
            result = False
            Dim aArray As Array = TryCast(a, Array)
            Dim bArray As Array = TryCast(b, Array)
            ' Both arrays must have the same runtime type and length, so a Byte() and an Integer()
            ' holding the same numbers compare False.
            If (Not aArray Is Nothing) AndAlso (Not bArray Is Nothing) AndAlso (a.GetType() Is b.GetType()) AndAlso (aArray.Length = bArray.Length) Then
                result = True
                For i As Integer = 0 To aArray.Length - 1
                    ' Recursion also covers nested arrays. Example: two separate Byte() {1, 2}
                    ' fail Equals because they are different references, then match element by
                    ' element, giving True.
                    If Not CompareObject(aArray.GetValue(i), bArray.GetValue(i)) Then
                        result = False
                        Exit For
                    End If
                Next
            End If
        End If

        Return result
    End Function
#End Region

End Class
