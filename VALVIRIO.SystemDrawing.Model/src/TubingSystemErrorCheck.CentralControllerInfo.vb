' Builds, for error checking, the list of central controllers reachable from one group's root
' controller, each paired with the chain of interface units below it. CreateList starts at the
' group's root and recurses through child keys, skipping interfaces, hub switches and PCs. A touch
' screen or old BacNet target is cleared instead of added, and a net relay interface target is
' replaced by the touch screen or old BacNet unit under it or on its RS-485 line. Each entry's
' constructor then builds its interface chain. All lookups go through the target's OwnerCollection
' by child and parent keys.
Imports ST.Common

Partial Public Class TubingSystemErrorCheck

#Region "エラーチェックチケット"
    Private Class CentralControllerInfo
        ''' <summary>
        ''' For a touch screen or old BacNet unit, the interface chain is read from its first
        ''' parent, so ParentKeys(0) must exist in that case or the lookup fails.
        ''' </summary>
        Public Sub New(centralControllerImage As CentralControllerImage)
            _Controller = centralControllerImage
            Dim centralControllers = Controller.OwnerCollection
            Dim controlImage = Controller
            If centralControllerImage.IsTouchScreen Then
                controlImage = centralControllers(Controller.ParentKeys(0))
            End If
            If centralControllerImage.IsOldBacNet Then
                controlImage = centralControllers(Controller.ParentKeys(0))
            End If
            Dim interfaze = (From childKey In controlImage.ChildKeys Where centralControllers(childKey).IsInterface Select centralControllers(childKey)).FirstOrDefault
            If interfaze IsNot Nothing Then
                ' Only the first interface child at each level is followed, so Interfaces is one
                ' path from nearest to farthest, e.g. controller→I1→I2 gives [I1, I2]; the loop
                ' stops at a unit with no interface child.
                Do While interfaze IsNot Nothing
                    Interfaces.Add(interfaze)
                    interfaze = (From childKey In interfaze.ChildKeys Where centralControllers(childKey).IsInterface Select centralControllers(childKey)).FirstOrDefault
                Loop
            End If
        End Sub

        Public ReadOnly Property Controller As CentralControllerImage
        Public ReadOnly Property Interfaces As New List(Of CentralControllerImage)

        ''' <summary>
        ''' テストデータ作成用
        ''' </summary>
        ''' <param name="thumbnailGroupKey"></param>
        ''' <param name="centralControllerImages"></param>
        ''' <returns></returns>
        Public Shared Function CreateList(thumbnailGroupKey As Integer, centralControllerImages As CentralControllerImages) As List(Of CentralControllerInfo)
            Dim list As New List(Of CentralControllerInfo)
            ' A root is a controller with no parent keys; only the first root of the group is
            ' used, and an empty list is returned when the group has none.
            Dim centralController = (From cc In centralControllerImages Where cc.GroupKey = thumbnailGroupKey AndAlso Not cc.ParentKeys.Any).FirstOrDefault
            If centralController IsNot Nothing Then
                list.AddRange(CentralControllerInfo.CreateList(centralController))
            End If
            Return list
        End Function

        ''' <summary>
        ''' 先頭の中央にぶら下がる集中コントローラ,I/Fから、
        ''' 集中コントローラにぶら下がるI/F/集中コントローラを探す
        ''' </summary>
        ''' <param name="target">最上階の先頭の中央コントローラ/I/F</param>
        ''' <returns>先頭の中央/I/Fにぶら下がる中央/I/F一覧</returns>
        ''' <remarks>
        ''' 引数targetがI/Fの場合
        ''' ・該当I/Fに集中線で繋がる集中コントローラ/I/Fを探す
        ''' ・該当I/Fに対して、もしくはI/Fに繋がる集中コントローラに対して、集中制御設定を行っている集中コントローラ/I/Fを探す
        ''' </remarks>
        Public Shared Function CreateList(target As CentralControllerImage) As List(Of CentralControllerInfo)
            Dim list As New List(Of CentralControllerInfo)
            Dim centralControllers = target.OwnerCollection

            '集中コントローラの場合画面(自身を返す)
            '自身がI/Fの場合、I/Fには集中制御が設定されない、代わりに集中制御線でつながれた集中コントローラが制御対象となるため
            'その集中コントローラを検索する
            Dim interfaze = target
            ' The target itself is the default entry; these two kinds are not added for
            ' themselves.
            If target.IsTouchScreen OrElse target.IsOldBacNet Then
                interfaze = Nothing
            End If

            If target.IsNetRelayInterface Then
                'Netリレーインターフェースの場合はこいつ自身が制御対象
                interfaze = Nothing
                'Netリレーの方は、Interfaceを取得してくるんですが、Interfaceの子供はCentralControllerのため、
                'オリジナルのつなぎを見る
                '子供はリレー？
                interfaze = (From childKey In target.ChildKeys Select item = centralControllers(childKey) Where item.IsTouchScreen OrElse item.IsOldBacNet).FirstOrDefault

                If interfaze Is Nothing Then
                    '画面が見つからない場合は該当集中制御で押されたラインの中継器を制御する
                    '(Netボックスのようなもの)
                    Dim linked = (From keyValue In centralControllers.JoinRs485Setting Where keyValue.Key = target.Key).Select(Function(keyValue) keyValue.Value)
                    If linked.Any Then
                        Dim lineIndex = linked.First
                        Dim repeaterKeys = (From keyValue In centralControllers.JoinRs485Setting Where keyValue.Value = lineIndex Select keyValue.Key).ToList
                        interfaze = (From controlImage In centralControllers Where (controlImage.IsTouchScreen OrElse controlImage.IsOldBacNet) AndAlso (controlImage.ParentKeys.Any AndAlso repeaterKeys.Contains(controlImage.ParentKeys(0)))).FirstOrDefault
                    End If
                End If
            End If
            If interfaze IsNot Nothing Then
                list.Add(New CentralControllerInfo(interfaze))
            End If

            ' Entries are added depth-first, each target before its descendants.
            For Each childKey In target.ChildKeys
                'ブレーカー（Mini,MicroB),ハブスイッチは無視
                Dim centralController = centralControllers(childKey)
                ' Children of skipped units are not visited by this recursion; interface children
                ' are reached only through the constructor's chain.
                If Not centralController.IsInterface AndAlso Not centralController.IsHubSwitch AndAlso Not centralController.IsPC Then
                    list.AddRange(CentralControllerInfo.CreateList(centralController))
                End If
            Next

            Return list
        End Function

    End Class

    Private Class CompliantManagerInfo
        Public CCImage As CentralControllerImage
        Public GroupKey As Integer
        Public Line1 As Integer
        Public Line2 As Integer
    End Class

#End Region

End Class
