''' <summary>
''' 室内機コレクションクラス
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class IndoorUnits
    Inherits SpgDocumentCountKeyCollectionBase(Of IndoorUnits, IndoorUnit)


#Region "メンバー変数"
    ''' <summary>この室内機コレクションを持つ配管系統</summary>
    <NonSerialized()> _
    Private _ts As TubingSystem = Nothing
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="document">このコレクションを所有するドキュメント</param>
    ''' <param name="ts">このコレクションを持つ配管系統</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(document)
        ' Set after the base constructor so the collection is tagged as the indoor-unit type.
        _objectType = ObjectTypeKeys.室内機
        _ts = ts
    End Sub
#End Region

#Region "Public プロパティ"

    ''' <summary>
    ''' この室内機コレクションを持つ配管系統
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
    End Property

#End Region

#Region "Protected Override メソッド"

    ''' <summary>
    ''' 室内機の作成
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <returns>作成された室内機オブジェクト</returns>
    ''' <remarks>継承した下位クラスで実装する</remarks>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        ' Every unit is created with this collection as its owner; LoadXml passes key 0 and then
        ' fills the new unit from XML.
        Return New IndoorUnit(Me, key)
    End Function

    ''' <summary>
    ''' ロード
    ''' </summary>
    ''' <param name="parent">親XMLエレメント</param>
    ''' <remarks></remarks>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        'すべて削除
        Me.Clear()
        'シリアライズ
        Dim child As Xml.XmlElement
        ' The collection is cleared first, then rebuilt from each child node of parent in document
        ' order.
        For Each child In parent.ChildNodes
            Dim item As IndoorUnit = Me.CreateItem(0)
            item.LoadXml(child)
            ' Units whose Master(False) lookup returns Nothing are dropped, so the loaded
            ' collection holds only units with a master record.
            If item.Master(False) IsNot Nothing Then
                Add(item)
            End If
        Next
    End Sub

#End Region

#Region "Public メソッド"

    ''' <summary>
    ''' 制御配線グループキーの使用回数を取得する
    ''' </summary>
    ''' <param name="groupKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetControlWiringGroupKeyUsedCount(ByVal groupKey As Integer) As Integer
        ' The count comes from the document's GroupNumberManager; this collection only forwards
        ' the call.
        Return Me._document.GroupNumberManager.GetControlWiringGroupKeyUsedCount(groupKey)
    End Function

    ''' <summary>
    ''' 表示順に並び替え
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SortByOrder(Optional ByVal changeIU As IndoorUnit = Nothing)
        ' Keeps the unit's Order values within 1..Count. If changeIU is given, it is pinned at its
        ' Order (clamped), and each other position goes to the remaining unit with the lowest
        ' Order, with ties going to the earlier unit. Example: A=1, B=2, C=3, with C moved to 1: C
        ' takes 1, A gets 2 and B gets 3. The physical item order is then rebuilt to match.
        Dim unit As IndoorUnit = Nothing

        '現在の表示順序(キー / 表示順)を保持
        Dim currentOrderList As New SortedList(Of Integer, Integer)
        For Each unit In Me
            ' A snapshot of key to Order taken before any change; SortedList.Add throws
            ' ArgumentException if two units share a key.
            currentOrderList.Add(unit.Key, unit.Order)
        Next

        '表示順序を設定 室内機に重複がないようにする
        Dim sortList As New SortedList(Of Integer, IndoorUnit)
        If changeIU IsNot Nothing Then
            If changeIU.Order < 1 Then
                changeIU.Order = 1
            ElseIf changeIU.Order > Count Then
                changeIU.Order = Count
            End If
            ' sortList maps each assigned position to its unit, so ContainsValue below skips units
            ' that have already been placed.
            sortList.Add(changeIU.Order, changeIU)
        End If

        For i As Integer = 1 To Count
            If (changeIU Is Nothing) OrElse (changeIU.Order <> i) Then
                Dim cIU As IndoorUnit = Nothing
                For Each unit In Me
                    If Not (sortList.ContainsValue(unit)) Then
                        ' The strict less-than keeps the first unit found when Orders are equal,
                        ' so equal Orders keep their collection order.
                        If (cIU Is Nothing) OrElse (unit.Order < cIU.Order) Then
                            cIU = unit
                        End If
                    End If
                Next
                If cIU IsNot Nothing Then
                    cIU.Order = i
                    sortList.Add(i, cIU)
                End If
            End If
        Next

        For Each unit In Me
            If unit.Order <> currentOrderList(unit.Key) Then
                '1ヶ所でも並び順が一致しない場合
                GoTo ChangeCollection
            End If
        Next

ChangeCollection:
        Dim beforeIndoorUnit As IndoorUnit = Nothing

        ' For each position i, the unit whose Order is i is found. The first one is moved before
        ' the current first item, and each later one is placed right after the previous one.
        For i As Integer = 1 To Count
            For Each unit In Me
                If unit.Order = i Then
                    Exit For
                End If
            Next

            If beforeIndoorUnit Is Nothing Then
                Me.MovePositionBefore(unit, Me.ItemAt(0))
            Else
                Me.MovePositionAfter(unit, beforeIndoorUnit)
            End If

            beforeIndoorUnit = unit
        Next

    End Sub

    ''' <summary>
    ''' 系統で使用されている室内機リストを取得しますが熱量交換器ユニットは含みません
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetIndoorUnits() As List(Of IndoorUnit)
        ' Units with no master record appear neither here nor in GetTotalHeatExchangeUnits.
        Dim ius As New List(Of IndoorUnit)
        For Each iu As IndoorUnit In Me
            If iu.Master(False) IsNot Nothing Then
                If iu.Master(False).IsTotalHeadExchangeUnit = False Then
                    ius.Add(iu)
                End If
            End If

        Next
        Return ius
    End Function

    ''' <summary>
    ''' 系統で使用されている熱量交換器ユニットの取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTotalHeatExchangeUnits() As List(Of IndoorUnit)
        Dim ius As New List(Of IndoorUnit)
        For Each iu As IndoorUnit In Me
            If iu.Master(False) IsNot Nothing Then
                If iu.Master(False).IsTotalHeadExchangeUnit = True Then
                    ius.Add(iu)
                End If
            End If
        Next
        Return ius
    End Function
    ''' <summary>
    ''' システム群の指定がある場合は段群内の室内機リスト
    ''' </summary>
    ''' <param name="systemGroupKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetSystemGroupIndoorUnits(Optional ByVal systemGroupKey As Integer = 0) As List(Of IndoorUnit)
        Dim units As New List(Of IndoorUnit)
        Select Case systemGroupKey
            Case 0  '段群未指定
                ' Key 0 returns every unit in the current collection order.
                units = CType(Me.ToList, List(Of IndoorUnit))
            Case Else  '段群指定
                ' A non-zero key returns at most one unit, the one at position key-1. Example:
                ' with 3 units, key 2 returns the second unit and key 4 returns an empty list.
                If Me.TubingSystem.IndoorUnits.Count >= systemGroupKey Then
                    units.Add(Me.ItemAt(systemGroupKey - 1))
                End If
        End Select

        Return units

    End Function
    ''' <summary>
    ''' アイテムの破棄
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DisposeItems()
        ' Skipped entirely once the collection is disposed.
        If Me.disposed = False Then
            For Each item As IndoorUnit In items
                item.Shape = Nothing '先にnothing設定 IndoorUnit.Disposeより
                item.Dispose()
            Next
        End If

    End Sub
#End Region

End Class
