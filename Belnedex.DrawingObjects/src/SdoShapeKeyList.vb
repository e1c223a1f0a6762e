' Keeps shape keys in insertion order with no duplicates by pairing the inherited list with a
' HashSet mirror. Add, Remove, RemoveAt and Clear update both, and Contains reads only the set.
' Any change made through members not redeclared here, such as Insert or the indexer setter,
' therefore leaves the two out of step. ToBytes/FromBytes and WriteXml/LoadXml are matching pairs
' that write keys in list order and rebuild them through Add, so duplicates in the input collapse.
Option Strict On
Option Explicit On
Imports System.Xml.Serialization
Imports Belnedex.DrawingObjects.Utilities
''' <summary>
''' シェイプの論理キーのリストを表します。
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoShapeKeyList
    Inherits List(Of Integer)

#Region "プライベート変数"
    ''' <summary>
    ''' Mirrors the list contents for constant-time Contains and duplicate checks.
    ''' </summary>
    Private keys As HashSet(Of Integer)
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
        keys = New HashSet(Of Integer)()
    End Sub
    ''' <summary>
    ''' 新しい実体としてコピーにより初期化します。
    ''' </summary>
    ''' <param name="keys">コピー元のインスタンス。</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal keys As SdoShapeKeyList)
        ' The parameter name hides the field, so the source list feeds both the base list and,
        ' through Me.keys, the new set; a Nothing source throws from the List constructor.
        MyBase.New(keys)
        Me.keys = New HashSet(Of Integer)(keys)
    End Sub
#End Region

#Region "キーのアクセス"
    ''' <summary>
    ''' リストに指定されたキーが含まれているか確認します。
    ''' </summary>
    ''' <param name="key">確認するキー。</param>
    ''' <returns>リストにキーが含まれていればTrue。</returns>
    ''' <remarks></remarks>
    Public Overloads Function Contains(ByVal key As Integer) As Boolean
        Return Me.keys.Contains(key)
    End Function
    ''' <summary>
    ''' すべてのキーを削除します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub Clear()
        MyBase.Clear()
        Me.keys.Clear()
    End Sub
    ''' <summary>
    ''' 論理キーをコレクションの末尾に追加します。
    ''' </summary>
    ''' <param name="key">リストに追加するシェイプ。</param>
    ''' <remarks></remarks>
    Public Overloads Sub Add(ByVal key As Integer)
        ' A repeated key is ignored, so AddRange of {3, 1, 3} leaves [3, 1].
        If Not Me.keys.Contains(key) Then
            MyBase.Add(key)
            Me.keys.Add(key)
        End If
    End Sub
    ''' <summary>
    ''' コレクションに要素を追加します。
    ''' </summary>
    ''' <param name="collection">追加する要素。</param>
    ''' <remarks></remarks>
    Public Overloads Sub AddRange(ByVal collection As IEnumerable(Of Integer))
        For Each key As Integer In collection
            Me.Add(key)
        Next
    End Sub
    ''' <summary>
    ''' 特定のオブジェクトを、削除します。
    ''' </summary>
    ''' <param name="key">削除するシェイプ。</param>
    ''' <remarks></remarks>
    Public Overloads Sub Remove(ByVal key As Integer)
        ' Because Add never stores a key twice, removing the first occurrence from the list
        ' removes it entirely; an absent key leaves both collections unchanged.
        MyBase.Remove(key)
        Me.keys.Remove(key)
    End Sub
    ''' <summary>
    ''' 指定されたインデックスにある要素を削除します。
    ''' </summary>
    ''' <param name="index">削除する要素のインデックス。</param>
    ''' <remarks></remarks>
    Public Overloads Sub RemoveAt(ByVal index As Integer)
        ' The value is read before removal so the set knows which key to drop; an out-of-range
        ' index throws here, before either collection changes.
        Dim key As Integer = MyBase.Item(index)
        MyBase.RemoveAt(index)
        Me.keys.Remove(key)
    End Sub
    ''' <summary>
    ''' 条件と一致する要素をすべて削除します。
    ''' </summary>
    ''' <param name="match">削除する要素の条件。</param>
    ''' <remarks></remarks>
    <Obsolete("使用不可", True)> _
    Public Overloads Sub RemoveAll(ByVal match As Predicate(Of Integer))
        '使用しない
    End Sub
    ''' <summary>
    ''' このインスタンスをバイト配列に変換します。
    ''' </summary>
    ''' <returns>変換されたバイト配列。</returns>
    ''' <remarks></remarks>
    Public Function ToBytes() As [Byte]()
        Dim values As New List(Of [Byte])()
        ' The layout is the count followed by each key; for example, [5, 9] writes the integers 2,
        ' 5 and 9.
        values.AddRange(SerializeTools.ToBytes(Me.Count))
        For Each item As Integer In Me
            values.AddRange(SerializeTools.ToBytes(item))
        Next

        Return values.ToArray()
    End Function
    ''' <summary>
    ''' バイト配列からインスタンスを復元します。
    ''' </summary>
    ''' <param name="bytes"></param>
    ''' <param name="startIndex"></param>
    ''' <remarks></remarks>
    Public Sub FromBytes([bytes] As [Byte](), ByRef startIndex As Integer)
        Me.Clear()

        ' The loop relies on each read moving startIndex, and because startIndex is ByRef the
        ' caller resumes right after the last key; a count of zero or less leaves the list empty.
        Dim readCount As Integer = SerializeTools.ToInteger([bytes], startIndex)
        For i As Integer = 0 To readCount - 1
            Me.Add(SerializeTools.ToInteger([bytes], startIndex))
        Next
    End Sub

    ''' <summary>
    ''' 指定されたコレクションの内容でインポートします。
    ''' </summary>
    ''' <param name="collection">インポート元のコレクション。</param>
    ''' <remarks></remarks>
    Public Overridable Overloads Sub Import(ByVal collection As SdoShapeKeyList)
        ' Passing this same instance empties it, because Clear runs before the loop reads it.
        Me.Clear()
        For Each item As Integer In collection
            Me.Add(item)
        Next
    End Sub
    ''' <summary>
    ''' XMLからの読み込みを行います。
    ''' </summary>
    ''' <param name="parent">親要素。</param>
    ''' <remarks></remarks>
    Public Overridable Overloads Sub LoadXml(ByVal parent As Xml.XmlElement)
        Me.Clear()
        ' Every child node must be an XmlElement, since the loop casts each one; its Key attribute
        ' is read as an integer.
        For Each itemElement As Xml.XmlElement In parent.ChildNodes
            Dim key As Integer = XmlTools.GetAttributeValueInteger(itemElement, "Key")
            Me.Add(key)
        Next
    End Sub
    ''' <summary>
    ''' XMLへの書き込みを行います。
    ''' </summary>
    ''' <param name="writer">書き込みを行うライタ。</param>
    ''' <param name="args">書き込み時の引数。</param>
    ''' <remarks></remarks>
    Public Overridable Overloads Sub WriteXml(ByVal writer As Xml.XmlWriter, ByVal args As SdoWriteXmlIOArgs)
        ' Writes one Item element with a Key attribute per key, the shape LoadXml reads back; the
        ' caller supplies the enclosing element.
        For Each item As Integer In Me
            writer.WriteStartElement("Item")
            XmlTools.WriteAttribute(writer, "Key", item.ToString())
            writer.WriteEndElement()
        Next
    End Sub
#End Region

End Class
