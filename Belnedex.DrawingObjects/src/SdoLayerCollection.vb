' Holds the layers of one page, keyed by integer, and keeps a separate, non-serialized list of
' selected layers. The Selected* properties act on that list as a group. Each setter writes to
' every selected layer. Each getter returns the shared value and, as a side effect, sets
' _propertyAllMatch, so PropertyAllMatch is only meaningful right after one of those getters.
' SelectOfGroupName fills the selection by group name, and GetLayerListOfGroupNameOrder reuses it.
' Clear and Remove trim the selection along with the contents, so the selection never keeps a
' layer that has left the collection.
Imports Belnedex.DrawingObjects.BaseCollections

''' <summary>
''' レイヤーコレクション
''' </summary>
<Serializable()> _
Public Class SdoLayerCollection
    Inherits DataCountKeyCollectionBase(Of SdoLayerCollection, SdoLayer)

    ''' <summary>なしを示すKey値</summary>
    Public Const NoneKey As Integer = -1
    ''' <summary>一般を示すKey値</summary>
    Public Const GeneralKey As Integer = 0

#Region "フィールド"
    ''' <summary>ページ</summary>
    <NonSerialized> _
    Protected _page As SdoPage = Nothing
    ''' <summary>選択中アイテムリスト</summary>
    <NonSerialized> _
    Protected _selectedItems As List(Of SdoLayer) = Nothing

#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        ' With no page, Root and Shapes cannot be used, because both read through _page.
        Me.New(Nothing)
    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New(ByVal page As SdoPage)
        MyBase.New(0)
        _page = page
        ' The selection starts as an empty list rather than Nothing, so Clear, Remove and every
        ' Selected* member work at once.
        _selectedItems = New List(Of SdoLayer)
    End Sub

    ''' <summary>
    ''' 破棄する
    ''' </summary>
    ''' <param name="disposing">マネージリソースとアンマネージリソースを解放する場合はTrue／アンマネージリソースだけ解放する場合はFalse</param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' _disposed is inherited, so a second Dispose call does nothing. Afterwards _selectedItems
        ' is Nothing, and Clear, Remove and the Selected* members can no longer run.
        If Not _disposed Then
            _selectedItems = Nothing
            _page = Nothing
            MyBase.Dispose(disposing)
        End If
    End Sub

#Region "プロパティ"

    ''' <summary>
    ''' ルート
    ''' </summary>
    Public ReadOnly Property Root() As SdoRoot
        Get
            ' Resolved through the page on every call, so it needs the page constructor.
            Return _page.Root
        End Get
    End Property

    ''' <summary>
    ''' ページ
    ''' </summary>
    Public ReadOnly Property Page() As SdoPage
        Get
            Return _page
        End Get
    End Property

    ''' <summary>
    ''' 図形コレクション
    ''' </summary>
    Public ReadOnly Property Shapes() As SdoShapeCollection
        Get
            Return _page.Shapes
        End Get
    End Property

#End Region

#Region "ICollection<TItem>メソッド"

    ''' <summary>
    ''' アイテムを生成して返す
    ''' </summary>
    ''' <param name="key">アイテムに設定するキー値</param>
    ''' <returns>生成したアイテム</returns>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        ' The base collection calls this override to build new items, and each new layer is linked
        ' back to this collection with the key it is given.
        Return New SdoLayer(Me, key)
    End Function

    ''' <summary>
    ''' 全てのアイテムを削除する
    ''' </summary>
    Public Overrides Sub Clear()
        ' The selection is emptied first, so no selected entry is left pointing at a layer that is
        ' no longer in the collection.
        _selectedItems.Clear()
        MyBase.Clear()
    End Sub

    ''' <summary>
    ''' 指定されたアイテムを削除する
    ''' </summary>
    ''' <param name="item">削除するアイテム</param>
    Public Overrides Sub Remove(ByVal item As SdoLayer)
        ' List.Remove returns False for a layer that was not selected, so removing an unselected
        ' layer does not fail here.
        _selectedItems.Remove(item)
        MyBase.Remove(item)
    End Sub

#End Region

#Region "グループ名"

    ''' <summary>
    ''' 全てのグループ名の一覧を返す
    ''' </summary>
    ''' <returns>グループ名のリスト</returns>
    Public Function GetGroupNames() As List(Of String)
        ' Names come out in order of first appearance with duplicates dropped. Layers in groups A,
        ' B, A, C give the list A, B, C. IndexOf makes this a linear search per layer.
        Dim groupNames As New List(Of String)
        Dim e As IEnumerator(Of SdoLayer) = Nothing
        Try
            ' The enumerator is taken explicitly so that the Finally block can dispose it even if
            ' reading a layer throws.
            e = MyBase.GetEnumerator()
            Do While e.MoveNext()
                With e.Current
                    '一覧にない場合
                    If groupNames.IndexOf(.GroupName) < 0 Then
                        'グループ名の一覧に加える
                        groupNames.Add(.GroupName)
                    End If
                End With
            Loop
        Finally
            If e IsNot Nothing Then
                e.Dispose()
            End If
        End Try
        Return groupNames
    End Function

    ''' <summary>
    ''' 指定されたグループ名のアイテムを選択する
    ''' </summary>
    ''' <param name="groupName">グループ名</param>
    Public Sub SelectOfGroupName(ByVal groupName As String)
        ' Replaces the whole selection rather than adding to it. VB's string = treats Nothing and
        ' "" as equal, so a Nothing group name also selects layers whose group name is empty.
        _selectedItems.Clear()
        Dim e As IEnumerator(Of SdoLayer) = Nothing
        Try
            e = MyBase.GetEnumerator()
            Do While e.MoveNext()
                With e.Current
                    If .GroupName = groupName Then
                        _selectedItems.Add(e.Current)
                    End If
                End With
            Loop
        Finally
            If e IsNot Nothing Then
                e.Dispose()
            End If
        End Try
    End Sub

#End Region

#Region "選択中のレイヤー"

    ''' <summary>
    ''' 選択中アイテムリスト
    ''' </summary>
    Public Property SelectedItems() As List(Of SdoLayer)
        Get
            ' Returns the live list, so changes made through it change the selection directly.
            Return _selectedItems
        End Get
        Set(ByVal value As List(Of SdoLayer))
            ' Swaps the list object itself. Clear, Remove and the Selected* members then work on
            ' the new list.
            _selectedItems = value
        End Set
    End Property
    ''' <summary>
    ''' 全ての選択アイテムにおいて該当プロパティが一致するか?
    ''' </summary>
    ''' <remarks>
    ''' PropertyAllMatchプロパティを参照し、プロパティの一致判定ができます。
    ''' </remarks>
    <NonSerialized> _
    Protected _propertyAllMatch As Boolean = False
    ''' <summary>
    ''' 全ての選択アイテムにおいて該当プロパティが一致するか?
    ''' </summary>
    ''' <remarks>
    ''' 選択された際のプロパティ項目の値を参照することで一致判定を行います。
    ''' </remarks>
    Public ReadOnly Property PropertyAllMatch() As Boolean
        Get
            ' Holds the result of whichever Selected* getter ran last. Before any getter has run
            ' it is False.
            Return _propertyAllMatch
        End Get
    End Property

    ''' <summary>
    ''' 選択中のレイヤーの表示・非表示フラグ
    ''' </summary>
    Public Property SelectedVisible() As Boolean
        Get
            ' The first selected layer seeds value and sets the flag to True, and the first later
            ' layer that differs clears the flag and stops the loop. With Visible True, True,
            ' False the flag ends False. With an empty selection the loop never runs, so the
            ' getter returns False and the flag stays False.
            Dim value As Boolean = False
            _propertyAllMatch = False
            For Each item As SdoLayer In _selectedItems
                With item
                    If Not _propertyAllMatch Then
                        value = .Visible
                        _propertyAllMatch = True
                    ElseIf .Visible <> value Then
                        _propertyAllMatch = False
                        Exit For
                    End If
                End With
            Next item
            Return value
        End Get
        Set(ByVal value As Boolean)
            ' Writes to every selected layer. With an empty selection it does nothing.
            For Each item As SdoLayer In _selectedItems
                item.Visible = value
            Next item
        End Set
    End Property

    ''' <summary>
    ''' 選択中のレイヤーのグループ名
    ''' </summary>
    Public Property SelectedGroupName() As String
        Get
            ' On a mismatch the result is "", which also looks like a real empty group name. Only
            ' PropertyAllMatch tells the two cases apart.
            Dim value As String = ""
            _propertyAllMatch = False
            For Each item As SdoLayer In _selectedItems
                With item
                    If Not _propertyAllMatch Then
                        value = .GroupName
                        _propertyAllMatch = True
                    ElseIf .GroupName <> value Then
                        value = ""
                        _propertyAllMatch = False
                        Exit For
                    End If
                End With
            Next item
            Return value
        End Get
        Set(ByVal value As String)
            For Each item As SdoLayer In _selectedItems
                item.GroupName = value
            Next item
        End Set
    End Property

    ''' <summary>
    ''' 選択中のレイヤーの節点表示・非表示フラグ
    ''' </summary>
    Public Property SelectedFunctionPointsVisible() As Boolean
        Get
            ' Same seed-and-compare pattern. Mixed values give False, so a False result needs
            ' PropertyAllMatch to tell "all off" from "mixed".
            Dim value As Boolean = False
            _propertyAllMatch = False
            For Each item As SdoLayer In _selectedItems
                With item
                    If Not _propertyAllMatch Then
                        value = .FunctionPointsVisible
                        _propertyAllMatch = True
                    ElseIf .FunctionPointsVisible <> value Then
                        value = False
                        _propertyAllMatch = False
                        Exit For
                    End If
                End With
            Next item
            Return value
        End Get
        Set(ByVal value As Boolean)
            For Each item As SdoLayer In _selectedItems
                item.FunctionPointsVisible = value
            Next item
        End Set
    End Property

    ''' <summary>
    ''' 選択中のレイヤーの有効／無効フラグ
    ''' </summary>
    Public Property SelectedEnabled() As Boolean
        Get
            ' Mixed Enabled values return False with the flag cleared.
            Dim value As Boolean = False
            _propertyAllMatch = False
            For Each item As SdoLayer In _selectedItems
                With item
                    If Not _propertyAllMatch Then
                        value = .Enabled
                        _propertyAllMatch = True
                    ElseIf .Enabled <> value Then
                        value = False
                        _propertyAllMatch = False
                        Exit For
                    End If
                End With
            Next item
            Return value
        End Get
        Set(ByVal value As Boolean)
            For Each item As SdoLayer In _selectedItems
                item.Enabled = value
            Next item
        End Set
    End Property

    ''' <summary>
    ''' 選択中のレイヤーの検索フラグ
    ''' </summary>
    Public Property SelectedPointSearch() As Boolean
        Get
            ' Mixed PointSearch values return False with the flag cleared.
            Dim value As Boolean = False
            _propertyAllMatch = False
            For Each item As SdoLayer In _selectedItems
                With item
                    If Not _propertyAllMatch Then
                        value = .PointSearch
                        _propertyAllMatch = True
                    ElseIf .PointSearch <> value Then
                        value = False
                        _propertyAllMatch = False
                        Exit For
                    End If
                End With
            Next item
            Return value
        End Get
        Set(ByVal value As Boolean)
            For Each item As SdoLayer In _selectedItems
                item.PointSearch = value
            Next item
        End Set
    End Property

    ''' <summary>
    ''' 選択中のレイヤーの図形を描画する際の既定色(argb値)
    ''' </summary>
    Public Property SelectedDrawColor() As Color
        Get
            ' Emptiness is compared separately because ToArgb gives 0 for both Color.Empty and a
            ' fully transparent black, so ARGB alone would treat them as equal. Any mismatch
            ' returns Color.Empty.
            Dim value As Color = Color.Empty
            _propertyAllMatch = False
            For Each item As SdoLayer In _selectedItems
                With item
                    If Not _propertyAllMatch Then
                        value = .DrawColor
                        _propertyAllMatch = True
                    ElseIf SdoTools.IsColorEmpty(value) <> SdoTools.IsColorEmpty(.DrawColor) _
                        OrElse value.ToArgb <> .DrawColor.ToArgb Then
                        value = Color.Empty
                        _propertyAllMatch = False
                        Exit For
                    End If
                End With
            Next item
            Return value
        End Get
        Set(ByVal value As Color)
            For Each item As SdoLayer In _selectedItems
                item.DrawColor = value
            Next item
        End Set
    End Property
    ''' <summary>
    ''' 選択中のレイヤーの図形を描画する際の既定色(基本色 : A値は規定値)
    ''' </summary>
    Public Property SelectedDrawColorBase() As Color
        Get
            ' Alpha is forced to 255 before comparing, so only RGB decides a match. Red at alpha
            ' 128 and red at alpha 255 count as equal, and the first layer's color, with its own
            ' alpha, is returned. A mismatch returns White.
            Dim value As Color = Color.Empty
            _propertyAllMatch = False
            For Each item As SdoLayer In _selectedItems
                With item
                    If Not _propertyAllMatch Then
                        value = .DrawColor
                        _propertyAllMatch = True
                    ElseIf SdoTools.IsColorEmpty(value) <> SdoTools.IsColorEmpty(.DrawColor) _
                        OrElse Color.FromArgb(255, value).ToArgb <> Color.FromArgb(255, .DrawColor).ToArgb Then
                        value = Color.White
                        _propertyAllMatch = False
                        Exit For
                    End If
                End With
            Next item
            Return value
        End Get
        Set(ByVal value As Color)
            For Each item As SdoLayer In _selectedItems
                With item
                    ' Each layer keeps its own alpha, unless its color's ARGB is 0, in which case
                    ' 255 is used so the new color is opaque. A layer at (64, 0, 0, 255) set to
                    ' red becomes (64, 255, 0, 0).
                    .DrawColor = Color.FromArgb((If(.DrawColor.ToArgb <> 0, .DrawColor.A, 255)), value)
                End With
            Next item
        End Set
    End Property
    ''' <summary>
    ''' 選択中のレイヤーの図形を描画する際の既定色(A値)
    ''' </summary>
    Public Property SelectedDrawColorAlpha() As Integer
        Get
            ' Only alpha and emptiness are compared, so layers with different RGB but the same A
            ' count as matching. A mismatch returns 255.
            Dim value As Integer = 0
            Dim valueColor As Color = Color.Empty
            _propertyAllMatch = False
            For Each item As SdoLayer In _selectedItems
                With item
                    If Not _propertyAllMatch Then
                        valueColor = .DrawColor
                        value = .DrawColor.A
                        _propertyAllMatch = True
                    ElseIf SdoTools.IsColorEmpty(valueColor) <> SdoTools.IsColorEmpty(.DrawColor) _
                        OrElse valueColor.A <> .DrawColor.A Then
                        value = 255
                        _propertyAllMatch = False
                        Exit For
                    End If
                End With
            Next item
            Return value
        End Get
        Set(ByVal value As Integer)
            For Each item As SdoLayer In _selectedItems
                With item
                    ' Keeps each layer's RGB and replaces only A. Color.FromArgb throws
                    ' ArgumentException when value is outside 0–255.
                    .DrawColor = Color.FromArgb(value, .DrawColor)
                End With
            Next item
        End Set
    End Property

    ''' <summary>
    ''' 選択中のレイヤーの印刷フラグ
    ''' </summary>
    Public Property SelectedPrinted() As Boolean
        Get
            Dim value As Boolean = False
            _propertyAllMatch = False
            For Each item As SdoLayer In _selectedItems
                With item
                    If Not _propertyAllMatch Then
                        value = .Printed
                        _propertyAllMatch = True
                    ElseIf .Printed <> value Then
                        value = False
                        _propertyAllMatch = False
                        Exit For
                    End If
                End With
            Next item
            Return value
        End Get
        Set(ByVal value As Boolean)
            For Each item As SdoLayer In _selectedItems
                item.Printed = value
            Next item
        End Set
    End Property
    ''' <summary>
    ''' 選択中のレイヤーの背景レイヤー・フラグ
    ''' </summary>
    Public Property SelectedBackground() As Boolean
        Get
            Dim value As Boolean = False
            _propertyAllMatch = False
            For Each item As SdoLayer In _selectedItems
                With item
                    If Not _propertyAllMatch Then
                        value = .Background
                        _propertyAllMatch = True
                    ElseIf .Background <> value Then
                        value = False
                        _propertyAllMatch = False
                        Exit For
                    End If
                End With
            Next item
            Return value
        End Get
        Set(ByVal value As Boolean)
            For Each item As SdoLayer In _selectedItems
                item.Background = value
            Next item
        End Set
    End Property

    ''' <summary>
    ''' 指定されたグループ名の最初のアイテムを返す
    ''' </summary>
    ''' <param name="groupName">グループ名</param>
    ''' <returns>アイテム／無い場合はNothing</returns>
    Public Function FirstItemOfGroupName(ByVal groupName As String) As SdoLayer
        ' Returns the first match in enumeration order, or Nothing when no layer has that group
        ' name.
        Dim item As SdoLayer = Nothing
        Dim e As IEnumerator(Of SdoLayer) = Nothing
        Try
            e = MyBase.GetEnumerator()
            Do While e.MoveNext()
                If e.Current.GroupName = groupName Then
                    item = e.Current
                    Exit Do
                End If
            Loop
        Finally
            If e IsNot Nothing Then
                e.Dispose()
            End If
        End Try
        Return item
    End Function
    ''' <summary>
    ''' 指定されたグループ名の最後のアイテムを返す
    ''' </summary>
    ''' <param name="groupName">グループ名</param>
    ''' <returns>アイテム／無い場合はNothing</returns>
    Public Function LastItemOfGroupName(ByVal groupName As String) As SdoLayer
        Dim item As SdoLayer = Nothing
        ' Scans from the highest index down. For an empty collection Count - 1 is -1, so the loop
        ' never runs and the result is Nothing.
        For i As Integer = Me.Count - 1 To 0 Step -1
            Dim layer As SdoLayer = ItemAt(i)
            If layer.GroupName = groupName Then
                item = layer
                Exit For
            End If
        Next i
        Return item
    End Function

    ''' <summary>
    ''' グループ名の順に並び直した各項目のリストを返す
    ''' </summary>
    ''' <returns>項目のリスト</returns>
    Public Function GetLayerListOfGroupNameOrder() As List(Of SdoLayer)
        ' Groups follow GetGroupNames order, and layers within a group follow enumeration order.
        ' Layers L1(A), L2(B), L3(A) give L1, L3, L2. Each SelectOfGroupName call overwrites the
        ' selection, so afterwards it holds the last group's layers. For an empty collection the
        ' selection is left untouched.
        Dim layerList As New List(Of SdoLayer)
        For Each groupName As String In GetGroupNames()
            SelectOfGroupName(groupName)
            For Each item As SdoLayer In _selectedItems 'SelectOfGroupNameメソッドの動作によりレイヤー順に入る
                layerList.Add(item)
            Next item
        Next
        Return layerList
    End Function

    ''' <summary>
    ''' 最初の背景レイヤーを返す
    ''' </summary>
    ''' <returns>レイヤー／無い場合はNothing</returns>
    Public Function GetFirstBackgroundLayer() As SdoLayer
        ' Returns the first layer in enumeration order whose Background flag is set, or Nothing if
        ' there is none.
        Dim layer As SdoLayer = Nothing
        Dim e As IEnumerator(Of SdoLayer) = Nothing
        Try
            e = MyBase.GetEnumerator()
            Do While e.MoveNext()
                With e.Current
                    If .Background Then
                        layer = e.Current
                        Exit Do
                    End If
                End With
            Loop
        Finally
            If e IsNot Nothing Then
                e.Dispose()
            End If
        End Try
        Return layer
    End Function

    ''' <summary>
    ''' 指定された項目名の背景かどうかフラグが一致するレイヤーを返す
    ''' </summary>
    ''' <param name="text">項目名</param>
    ''' <param name="background">背景レイヤー・フラグ</param>
    ''' <returns>レイヤー／無い場合はNothing</returns>
    Public Overloads Function ItemOfText(ByVal text As String, ByVal background As Boolean) As SdoLayer
        ' Both Text and the Background flag must match. The first such layer wins, and Nothing is
        ' returned when neither condition is met together.
        Dim layer As SdoLayer = Nothing
        Dim e As IEnumerator(Of SdoLayer) = Nothing
        Try
            e = MyBase.GetEnumerator()
            Do While e.MoveNext()
                With e.Current
                    If .Text = text AndAlso .Background = background Then
                        layer = e.Current
                        Exit Do
                    End If
                End With
            Loop
        Finally
            If e IsNot Nothing Then
                e.Dispose()
            End If
        End Try
        Return layer
    End Function

#End Region

End Class
