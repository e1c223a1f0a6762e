''' <summary>
''' Holds the DXF items of one DirectDXFStream as an ordered list, with a back-reference to that
''' owner. The stream's loader appends items through Add while it parses. Lookups compare item names
''' exactly and give either the first matching position from a start index, every matching position,
''' or the matching items themselves. The stream uses the item lookup to find the SECTION items that
''' hold header variables. Dispose only drops the back-reference and leaves the list contents in
''' place.
''' </summary>
Public Class DirectDXFStreamItems
    Inherits Generic.List(Of DirectDXFItem)
    '//=====================================================================================================
    ' 定義
    '//=====================================================================================================
    Protected Const InitItemAllocCount As Integer = 65536
    Protected Const InitItemAddWithAllocCount As Integer = 1024
    Protected Const InitValueAllocCount As Integer = 32
    Protected Const InitValueAddWithAllocCount As Integer = 8

    '//=====================================================================================================
    ' メンバー変数の定義
    '//=====================================================================================================
    Protected _root As DirectDXFStream = Nothing

    '//=====================================================================================================
    ' コンストラクタ
    '//=====================================================================================================
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="root">図面全体の情報の保持クラス</param>
    ''' <remarks></remarks>
    Public Sub New(root As DirectDXFStream)
        _root = root
    End Sub

    '//=====================================================================================================
    ' デストラクタ
    '//=====================================================================================================
    ''' <summary>
    ''' デストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose()
        _root = Nothing
    End Sub

    '//=====================================================================================================
    ' プロパティー
    '//=====================================================================================================
    ''' <summary>
    ''' 図面全体の情報の保持クラス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Root As DirectDXFStream
        Get
            Return _root
        End Get
    End Property

    '//=====================================================================================================
    ' メソッド
    '//=====================================================================================================
    ''' <summary>
    ''' 追加
    ''' </summary>
    ''' <param name="name">アイテム名</param>
    ''' <param name="index">追加位置</param>
    ''' <returns>追加したアイテム</returns>
    ''' <remarks></remarks>
    Public Function Add(name As String, Optional index As Integer = -1) As DirectDXFItem
        ' An index of -1 appends the item. Any other index is passed to List.Insert, so an index
        ' below 0 (other than -1) or above Count throws ArgumentOutOfRangeException. The new item
        ' is returned so the caller can add its values.
        Dim item As New DirectDXFItem(name)

        If (index = -1) Then
            MyBase.Add(item)
        Else
            MyBase.Insert(index, item)
        End If

        Return item
    End Function

    ''' <summary>
    ''' アイテム位置のインデックスを取得
    ''' </summary>
    ''' <param name="name">キー</param>
    ''' <param name="startIndex">検索開始位置(startIndex番目のアイテムを含む)</param>
    ''' <returns>見つからない場合-1が返されます。</returns>
    ''' <remarks></remarks>
    Public Function FindName(name As String, Optional startIndex As Integer = 0) As Integer
        Dim result As Integer = -1

        Dim index As Integer
        ' The search includes startIndex itself. A startIndex at or past Count skips the loop and
        ' returns -1. To find the next match after a hit at i, call again with i + 1.
        For index = startIndex To Me.Count - 1
            '指定名称と一致する場合止める
            If (Me.Item(index).Name = name) Then
                result = index
                Exit For
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' キーと一致するアイテムのIndexリストを返す。
    ''' </summary>
    ''' <param name="name">キー</param>
    ''' <returns>見つからない時は空のリストが返されます。</returns>
    ''' <remarks></remarks>
    Public Function GetIndexListOfName(name As String) As List(Of Integer)
        ' Gives positions in ascending order. For items named SECTION, ENDSEC, SECTION it returns
        ' 0 and 2 for "SECTION", and an empty list when nothing matches.
        Dim result As New List(Of Integer)
        Dim index As Integer
        For index = 0 To Me.Count - 1
            If (Me.Item(index).Name = name) Then
                result.Add(index)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' キーと一致するアイテムの配列を返す。
    ''' </summary>
    ''' <param name="name">キー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetItemListOfName(name As String) As List(Of DirectDXFItem)
        ' Gives the matching item objects themselves in list order, so changes made through the
        ' result also change the items held here.
        Dim result As New List(Of DirectDXFItem)
        For Each item As DirectDXFItem In Me
            If (item.Name = name) Then
                result.Add(item)
            End If
        Next

        Return result
    End Function
End Class
