' Clears group control for follower groups that lack a leader, and declares the enums and key
' constants the design dialog uses for process state, grid columns, Excel output columns and tree
' icons. FollowerGrpOptimize first collects the indoor units' leader group names. It resets
' follower-only indoor-unit groups on _documentCopy, and, unless IduOnly is set, also resets
' follower-only ventilator and ERV-kit groups on _document. Each group name is reset once per
' pass.
#Region "Imports"

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports C1.C1Report
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.SystemModule
Imports VALVIRIO.SystemDrawing.Model.PreferenceModule
Imports VALVIRIO.SystemDrawing.My.Resources

#End Region


    Partial Public Class DesignDialog
        Inherits DialogBase

#Region "Declare"

#End Region

#Region "Grouping"
        'グルーピングの最適化を実行する
        Private Sub FollowerGrpOptimize(iduList As List(Of IndoorUnit), Optional IduOnly As Boolean = False)
            If iduList Is Nothing OrElse Not iduList.Any() Then Exit Sub 'アイテムがなければ終了する

            ' Distinct group names that have at least one leader indoor unit. The query is
            ' deferred, so it is re-evaluated against iduList at each Contains call below.
            ' Ventilator and ERV-kit leaders are not counted here.
            Dim leaderGrpNames = iduList _
                .Where(Function(idu As IndoorUnit) Not String.IsNullOrEmpty(idu.GroupName) _
                    AndAlso idu.GroupControl = GroupControlStats.Leader) _
                .GroupBy(Function(idu As IndoorUnit) idu.GroupName, Function(GroupName As String, a As IEnumerable(Of IndoorUnit)) New With {Key .GroupName = GroupName, .First = a.First()}) _
                .Select(Function(a) a.GroupName)

            'iduを優先する
            For Each grpName In iduList _
                .Where(Function(unit As IndoorUnit) Not String.IsNullOrEmpty(unit.GroupName) _
                    AndAlso unit.GroupControl = GroupControlStats.Follower _
                    AndAlso Not leaderGrpNames.Contains(unit.GroupName)) _
                .GroupBy(Function(unit As IndoorUnit) unit.GroupName, Function(GroupName As String, a As IEnumerable(Of IndoorUnit)) New With {Key .GroupName = GroupName, .First = a.First()}) _
                .Select(Function(a) a.GroupName)
                ' The GroupBy reduces followers to distinct names. For example, A(Leader,"G1"),
                ' B(Follower,"G1"), C(Follower,"G2") and D(Follower,"G2") give leader names {G1},
                ' so only "G2" is reset, and only once.
                Me._documentCopy.IndoorUnitGroups.ResetGroupControl(grpName)
            Next

            ' Indoor-unit groups were reset on _documentCopy above. The ventilator and ERV-kit
            ' groups below are reset on _document.
            If Not IduOnly Then
                Dim grpNames = New List(Of String)()

                ' A ventilator group is skipped when an indoor-unit leader shares its name.
                Dim erv = Me._document.TubingSystems.ItemOfText("Ventilators").Ventilators.Where(Function(unit As Ventilator) Not String.IsNullOrEmpty(unit.GroupName) _
                    AndAlso unit.GroupControl = GroupControlStats.Follower _
                    AndAlso Not leaderGrpNames.Contains(unit.GroupName)) _
                    .GroupBy(Function(unit As Ventilator) unit.GroupName, Function(GroupName As String, a As IEnumerable(Of Ventilator)) New With {Key .GroupName = GroupName, .First = a.First()}) _
                    .Select(Function(a) a.GroupName)
                grpNames.AddRange(erv)

                Dim ervkit = Me._document.TubingSystems.ItemOfText("ERV").ERVKits.Where(Function(unit As ERVKit) Not String.IsNullOrEmpty(unit.GroupName) _
                    AndAlso unit.GroupControl = GroupControlStats.Follower _
                    AndAlso Not leaderGrpNames.Contains(unit.GroupName)) _
                    .GroupBy(Function(unit As ERVKit) unit.GroupName, Function(GroupName As String, a As IEnumerable(Of ERVKit)) New With {Key .GroupName = GroupName, .First = a.First()}) _
                    .Select(Function(a) a.GroupName)
                grpNames.AddRange(ervkit)

                ' Merging both lists can repeat a name that has follower ventilators and follower
                ' ERV kits. Grouping again resets each name once.
                For Each resetGrpName In grpNames.GroupBy(Function(grpName As String) grpName, Function(grpName As String, a As IEnumerable(Of String)) New With {Key .grpName = grpName, .First = a.First()}).Select(Function(a) a.grpName)
                    Me._document.IndoorUnitGroups.ResetGroupControl(resetGrpName)
                Next
            End If
        End Sub

#End Region

#Region "enum"
        ''' <summary>
        ''' 処理モード
        ''' </summary>
        ''' <remarks></remarks>
        Private Enum ProcessMode
            ''' <summary>
            ''' No explicit values are given, so members count up from zero in declaration order.
            ''' </summary>
            ProcessEnd
            Load
            GridReflesh
        End Enum

        ''' <summary>
        ''' Member values follow declaration order from Head = 0 to Fixed = 24. Inserting or
        ''' reordering members shifts every later value.
        ''' </summary>
        Private Enum IuCols
            Head
            No
            SystemName
            Type
            Model
            Name
            Room
            Floor
            AutoSize
            EquivalentHP
            GroupControl
            GroupSetting
            CoolingDB
            CoolingWB
            RoomHumidity
            CoolingCapacity
            SensibleCapacity
            HeatingCapacity
            PipingRealLength
            PipingEquivalentLength
            Elevation
            PMVKit
            PMVKitElevation
            FanSpeed
            Fixed
        End Enum

        ''' <summary>
        ''' Head = 0 through Fixed = 4. This is a shorter column set than IuCols, so the same name
        ''' can have a different value in each enum.
        ''' </summary>
        Private Enum ComboIuCols
            Head
            No
            Model
            Name
            Fixed
        End Enum

        ''' <summary>
        ''' IU内部設計テーブルのExcel出力列設定
        ''' </summary>
        Private Enum ExcelIuCols
            ''' <summary>
            ''' Type = 0. The order differs from IuCols, and AirVolume and ESP appear only here, so
            ''' IuCols values cannot be used as Excel positions.
            ''' </summary>
            Type
            AutoSize
            Model
            Name
            Floor
            Room
            RequiredCapacityCooling
            RequiredCapacitySensible
            RequiredCapacityHeating
            GroupControl
            GroupSetting
            PipingRealLength
            PipingEquivalentLength
            Elevation
            PMVKit
            PMVKitElevation
            FanSpeed
            CoolingDB
            CoolingWB
            RoomHumidity
            AirVolume
            ESP
        End Enum

        ''' <summary>
        ''' 空調機ツリービュー用アイコンキー
        ''' </summary>
        Public Class OuTreeViewImageKeys
            ''' <summary>
            ''' These constants are string keys, so they must match the keys under which the tree
            ''' view's images are registered.
            ''' </summary>
            Public Const System As String = "System"
            Public Const OutdoorUnitImage As String = "OutdoorUnitImage"
            Public Const IndoorUnitImage As String = "IndoorUnitImage"
        End Class

        ''' <summary>
        ''' Values run from OnlyUp = 0 to Both = 2, in declaration order.
        ''' </summary>
        Private Enum UpDownMode
            OnlyUp   ' 上のみ
            OnlyDown ' 下のみ
            Both     ' 上下両方
        End Enum
#End Region

    End Class

