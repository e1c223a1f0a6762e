' Builds, for a selected controller image, a map from group key to line-number entries that
' records which controllers are connected and under which relay address. It also assigns free
' addresses to Net relay interfaces. The touch-screen/server path calls SetRelayIFAutoAddress
' first, so duplicate addresses are reset and empty ones filled before any NetRelayAddress is
' read. That path then uses either the first parent manager's address or, when that manager is
' keyed in _joinRs485Setting, every manager sharing its joined value. Both lookup paths pass the
' downstream walk to getGroupKeysConnectControllerFromManager, and key 1 holds the starting
' controller's own entry.
Option Strict On
#Region "Option Setting"
Imports Belnedex
Imports OBDALIA.AC.Template
Imports Belnedex.DrawingObjects
Imports VALVIRIO.DrawingObjects
Imports Belnedex.CadDrawing
Imports System.Drawing
Imports VALVIRIO.Common
Imports VALVIRIO.Document
#End Region
Partial Public Class CentralControllerImages
    Inherits SpgDocumentCountKeyCollectionBase(Of CentralControllerImages, CentralControllerImage)
#Region "Members"
    ''' <summary>
    ''' 連接画像情報格納
    ''' </summary>
    ''' <remarks>Key:CurrentControllerImage.key.value:CurrentControllerImageからの相対アドレス</remarks>

#End Region
#Region "Methods"
#Region "IF082補正関連"
    ' 制御器の親子関係を調査するメソッド（名称変更）

    ''' <summary>
    ''' 選択された画像がTouchScreenもしくは、Serverの場合
    ''' </summary>
    ''' <param name="baseController"></param>
    ''' <returns></returns>
    ''' <remarks></remarks> 
    Private Function getGroupKeysConnectControllerFromTouchOrServer(baseController As CentralControllerImage) As Dictionary(Of Integer, List(Of ConnectLineNoInfo))
        ' An empty dictionary, not Nothing, comes back for an error image, missing parents or no
        ' parent manager.
        Dim groupKeys As New Dictionary(Of Integer, List(Of ConnectLineNoInfo))
        If baseController.IsError = True Then Return groupKeys
        If baseController.ParentKeys Is Nothing Then Return groupKeys

        '接続可能なマネージャー(親)を探す
        Dim parentManager = (From item In items Where item.IsManager = True AndAlso baseController.ParentKeys.Contains(item.Key))
        ' Only managers whose keys appear in baseController.ParentKeys qualify; when there are
        ' several, the first in items order becomes the base.
        If parentManager.Any = False Then Return groupKeys

        '先頭のマネージャーを確定
        Dim baseManagerKey As Integer = parentManager.First.Key

        'IF-082の自動アドレス設定処理開始
        SetRelayIFAutoAddress()

        '2025/01/23 既設マネージャーの場合をスキップ
        If Me._joinRs485Setting.ContainsKey(baseManagerKey) = False Then

            '選択されたタッチスクリーン（ベース）
            Dim targetTouchScreen As CentralControllerImage = parentManager.First()

            '基本の値をセット
            Dim controllerRelayAddress As Integer = targetTouchScreen.NetRelayAddress
            '基本の値をセット
            Dim targetLineNoInfoList As New List(Of ConnectLineNoInfo)

            '中央管理パネルの場合（補正後のアドレスをセット）
            AddUniqLineNoInfoList(targetLineNoInfoList, targetTouchScreen.GroupKey, 1, controllerRelayAddress)


            'マネージャーのリレーIF取得
            Dim relayInterfaces = (From row In targetTouchScreen.ParentKeys Where Me(row).IsManager = True OrElse Me(row).IsNetRelayInterface = True Order By Me(row).ImageShape.Pin.Y Descending)

            ' Only the first parent, the one with the largest Pin.Y, is followed.
            If relayInterfaces.Any Then
                'マネージャーのみのリストで処理
                Dim firstTargetController As Integer = relayInterfaces.First
                ' The groups from this walk are rebuilt below with each entry's relay address
                ' replaced by the panel's controllerRelayAddress.
                Dim groupKeysConnectControllerFromManager = getGroupKeysConnectControllerFromManager(Me(firstTargetController))

                '保持するアドレスは行番号
                For Each groupKey In groupKeysConnectControllerFromManager
                    ' A fresh list per group keeps each group key's entries separate.
                    Dim groupLineNoInfoList As New List(Of ConnectLineNoInfo)
                    For Each LineNoInfo In groupKey.Value
                        AddUniqLineNoInfoList(groupLineNoInfoList, LineNoInfo.GroupKey, LineNoInfo.LineNo, controllerRelayAddress)

                    Next
                    AddConnectLineNoInfoList(groupKeys, groupKey.Key, groupLineNoInfoList)
                Next
            End If


            '中央管理パネルの場合（補正後のアドレスをセット）
            AddConnectLineNoInfoList(groupKeys, 1, targetLineNoInfoList)
            Return groupKeys

        Else
            ' RS485結合状態のマネージャーの場合（ベースマネージャーの値をセット）
            Dim controllerRelayAddress As Integer = Me._joinRs485Setting(baseManagerKey)

            '基本入出力値情報格納リスト

            Dim parentTargets As IOrderedEnumerable(Of Integer) =
             (From joinRs485Info In Me._joinRs485Setting.Where(Function(row) row.Value = controllerRelayAddress) Select joinRs485Info.Key Order By Key)


            ' These are the keys sharing the base manager's joined value, in ascending order; for
            ' example, {3→7, 5→7, 8→2} with base key 3 yields 3 then 5, and key 8 is skipped.
            For Each targetControllerKey In parentTargets

                'ベース画像
                Dim baseControlImage As CentralControllerImage = Me(targetControllerKey)

                'エラー図形はスキップ
                If baseControlImage.IsError Then Continue For


                '基本の値をセット
                Dim targetLineNoInfoList As New List(Of ConnectLineNoInfo)
                '中央管理パネルの場合（補正後のアドレスをセット）
                Dim ctrlRelayAddress As Integer = 0

                ' Each joined manager uses its own NetRelayAddress here, not the shared joined
                ' value read from _joinRs485Setting.
                ctrlRelayAddress = baseControlImage.NetRelayAddress
                AddUniqLineNoInfoList(targetLineNoInfoList, baseControlImage.GroupKey, 1, ctrlRelayAddress)
                AddConnectLineNoInfoList(groupKeys, 1, targetLineNoInfoList)
                ' Clearing lets the same list collect the downstream entries that follow.
                targetLineNoInfoList.Clear()


                'マネージャーのリレーIF取得
                Dim relayInterfaces = (From row In baseControlImage.ParentKeys Where Me(row).IsManager = True Order By Me(row).ImageShape.Pin.Y Descending)

                ' Only IsManager parents count in this branch; when there are none, the joined
                ' manager itself starts the walk.
                If relayInterfaces.Any Then
                    'マネージャーのみのリストで処理
                    Dim firstTargetController As Integer = relayInterfaces.First
                    Dim groupKeysConnectControllerFromManager = getGroupKeysConnectControllerFromManager(Me(firstTargetController))

                    '保持するアドレスは行番号
                    For Each groupKey In groupKeysConnectControllerFromManager
                        For Each LineNoInfo In groupKey.Value
                            ' targetLineNoInfoList is not renewed per group, so each later group
                            ' is passed the entries gathered for earlier groups as well.
                            AddUniqLineNoInfoList(targetLineNoInfoList, LineNoInfo.GroupKey, LineNoInfo.LineNo, ctrlRelayAddress)
                        Next
                        AddConnectLineNoInfoList(groupKeys, groupKey.Key, targetLineNoInfoList)
                    Next
                Else
                    '中央管理パネルの場合（補正後のアドレスをセット）

                    Dim groupKeysConnectControllerFromManager = getGroupKeysConnectControllerFromManager(baseControlImage)

                    '保持するアドレスは行番号
                    For Each groupKey In groupKeysConnectControllerFromManager
                        For Each LineNoInfo In groupKey.Value
                            ' The joined manager's own address is stamped on every entry, matching
                            ' its key-1 entry.
                            AddUniqLineNoInfoList(targetLineNoInfoList, LineNoInfo.GroupKey, LineNoInfo.LineNo, ctrlRelayAddress)
                        Next
                        AddConnectLineNoInfoList(groupKeys, groupKey.Key, targetLineNoInfoList)
                    Next
                End If


            Next

            ' Each non-error joined manager contributes one key-1 call plus one call per
            ' downstream group.
            Return groupKeys

        End If

    End Function

    ''' <summary>
    ''' Netリレーインターフェースのアドレス自動設定処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetRelayIFAutoAddress() As Boolean
        ' ベース戻り値を設定
        Dim lblnRtn As Boolean = False

        '空アドレス登録
        Dim grouplist = (From row In Me
            Group By row.NetRelayAddress Into Count()
            ).Where(Function(row) row.Count > 1
            ).Select(
               Function(row) New With {
                   .NetRelayAddress = row.NetRelayAddress,
                   .Count = row.Count
                   }
            )


        ' Keys to reset accumulate across all duplicate addresses; a key reset twice only gets 0
        ' written again.
        Dim ClearcRelayInfo As New List(Of Integer)
        For Each row In grouplist

            Dim lstClearRelayInfo = (From item In Me Where item.NetRelayAddress = row.NetRelayAddress)
            If lstClearRelayInfo.Any = False Then Continue For
            ' Starting at index 1 keeps the first image in collection order at the shared address;
            ' for example, A, B and C at 5 leave A at 5 and set B and C to 0.
            For intCount = 1 To lstClearRelayInfo.Count - 1
                ClearcRelayInfo.Add(lstClearRelayInfo(intCount).Key)
            Next
            For Each ClearKey In ClearcRelayInfo

                ' Images at 0 also form a duplicate group when more than one exists, and they are
                ' simply set to 0 again.
                Me(ClearKey).NetRelayAddress = 0

            Next

        Next

        'Netリレーインターフェース取得
        Dim lstManagerInterface As New List(Of CentralControllerImage)
        ' Only non-error interfaces with no address (0 or less), including those just reset, are
        ' filled.
        lstManagerInterface.AddRange(
            From row In Me Where row.IsNetRelayInterface AndAlso
            row.NetRelayAddress <= 0 AndAlso row.IsError = False
        )

        ' Candidates are 1 to 12 minus the addresses of non-error images keyed in
        ' _joinRs485Setting and of the interfaces already set in this loop, and the smallest one
        ' is taken. For example, with 1, 2 and 4 taken, the interface gets 3. If all 12 are taken,
        ' the interface stays at 0 or below.
        For Each itemCheck In lstManagerInterface
            '選択されたNetリレーインターフェースを参照可能なマネージャーから，未使用のアドレスを設定する
            Dim arySelectAddress = Enumerable.Range(1, 12).ToList.Except(
                (From row In Me._joinRs485Setting
                Where Me(row.Key).IsError = False
                Select Me(row.Key).NetRelayAddress).Union(
                From row In lstManagerInterface Select row.NetRelayAddress))

            '使用可能なアドレスがある場合はセット
            If arySelectAddress.Any Then
                ' The list holds the same image objects, so this assignment is seen by the Union
                ' on the next iteration and two interfaces never get the same candidate.
                itemCheck.NetRelayAddress = arySelectAddress.Min
                ' True means at least one interface got an address; False also results when none
                ' needed one.
                lblnRtn = True
            End If
        Next


        ' 戻り値を返す
        Return lblnRtn

    End Function

    ''' <summary>
    ''' 制御器の親子関係を調査するメソッド(中央管理パネル以外からの選択として単体処理）
    ''' </summary>
    ''' <param name="baseController"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getGroupKeysConnectControllerFromOther(baseController As CentralControllerImage) As Dictionary(Of Integer, List(Of ConnectLineNoInfo))

        Dim groupKeys As New Dictionary(Of Integer, List(Of ConnectLineNoInfo))

        Dim targetLineNoInfoList As New List(Of ConnectLineNoInfo)
        ' The base controller's own entry, with its own address, goes under key 1.
        AddUniqLineNoInfoList(targetLineNoInfoList, baseController.GroupKey, 1, baseController.NetRelayAddress)
        AddConnectLineNoInfoList(groupKeys, 1, targetLineNoInfoList)
        ' Clearing lets the list be reused for the downstream entries.
        targetLineNoInfoList.Clear()

        'Netリレーインターフェース取得
        Dim lstManagerInterface = (From ctrlr In baseController.ParentKeys Where Me(ctrlr).IsManager OrElse Me(ctrlr).IsNetRelayInterface Order By Me(ctrlr).ImageShape.Pin.Y Descending)


        ' Parents here include Net relay interfaces as well as managers, and the one with the
        ' largest Pin.Y is taken.
        If lstManagerInterface.Any Then
            'マネージャーのベースで処理
            Dim targetMnagaer = lstManagerInterface.First
            Dim groupKeysConnectControllerFromManager = getGroupKeysConnectControllerFromManager(Me(targetMnagaer))

            '保持するアドレスは行番号
            For Each groupKey In groupKeysConnectControllerFromManager
                For Each LineNoInfo In groupKey.Value
                    ' Entries keep the RelayAddress reported by the manager walk rather than the
                    ' base controller's address.
                    AddUniqLineNoInfoList(targetLineNoInfoList, LineNoInfo.GroupKey, LineNoInfo.LineNo, LineNoInfo.RelayAddress)
                Next
                ' As in the joined branch, the list carries entries from earlier groups into later
                ' calls.
                AddConnectLineNoInfoList(groupKeys, groupKey.Key, targetLineNoInfoList)
            Next
        Else
            'マネージャーのベースで処理
            Dim groupKeysConnectControllerFromManager = getGroupKeysConnectControllerFromManager(baseController)

            '保持するアドレスは行番号
            For Each groupKey In groupKeysConnectControllerFromManager
                For Each LineNoInfo In groupKey.Value
                    ' With no qualifying parent, the base controller starts the walk and its own
                    ' address is stamped on every entry.
                    AddUniqLineNoInfoList(targetLineNoInfoList, LineNoInfo.GroupKey, LineNoInfo.LineNo, baseController.NetRelayAddress)
                Next
                AddConnectLineNoInfoList(groupKeys, groupKey.Key, targetLineNoInfoList)
            Next

        End If

        ' Unlike the touch-screen/server path, this one neither checks IsError nor runs the
        ' address auto-setting first.
        Return groupKeys

    End Function
#End Region
#End Region
#Region "更新"
#End Region
End Class
