' Keeps the document's table of group-control names, each mapped to an integer number, and finds
' the indoor units, flex-air inner units, ventilators and ERV kits that belong to a group across
' the document's tubing systems, optionally leaving out one system by key. The table is written to
' and read from XML through AppendXml and LoadXml, and copied from another instance by Import.
' Membership itself is not stored here: every lookup reads the units' GroupName and GroupControl
' fields, so Remove leaves the units untouched and ResetGroupControl leaves the table untouched.
' ErrorCheck is the main consumer: it strips old GroupSetting entries, checks each group's member
' count against a limit, walks the piping upstream to find groups split across flow selectors or
' shutoff valves, and posts one consolidated error per system before each system's own check runs.
#Region "Imports"

Imports System.Xml

Imports Belnedex.DrawingObjects
Imports MELRERO.Common
Imports MultiLanguageUtility

#End Region

''' <summary>
''' Being serializable, instances are walked field by field by a runtime serializer, which includes
''' the Document reference in _document and not only the name table.
''' </summary>
<Serializable()>
Public Class IndoorUnitGroups

    ''' <summary>
    ''' Prefix for generated names in AddNewName, which appends a counter starting at 2, giving
    ''' names such as Group2 and Group3.
    ''' </summary>
    Protected Const DefaultGroupName As String = "Group"

    Public Event ErrorListChanged()

#Region "Variables"

    ''' <summary>
    ''' The document whose tubing systems and design-only indoor units are searched by every lookup;
    ''' it is set once in the constructor. _list maps each group name to its number, assigned by
    ''' AddNewName, LoadXml or Import.
    ''' </summary>
    Protected _document As Document
    'Ver.1.20.1 折れ管 2020.10.23 start
    Protected _list As Dictionary(Of String, Integer)
    'Ver.1.20.1 折れ管 2020.10.23 end

#End Region

    ''' <summary>
    ''' Resource keys passed to ResourceUtility.GetString in ErrorCheck; the Des constants supply
    ''' error titles and the Adv constants supply the sub-message text, two of which go through
    ''' ReplaceErrAdvice to have placeholders filled.
    ''' </summary>
    Private Const Desグループ制御エラー As String = "D0063M0204"
    Private Const Advグループ8台以上 As String = "D0063M0205"
    'Ver.1.30.5 SMMS-U SUS-THZ  グループ制御アラート追加 start
    Private Const Advグループヘッダのみ As String = "D0063M0208" '「グループ制御対象は接続されていません。」
    'Ver.1.30.5 SMMS-U SUS-THZ  グループ制御アラート追加 end
    Private Const Desグループエラー統合 As String = "D0063M0236"
    Private Const Advグループエラー統合 As String = "D0063M0237"
    Private Const Adv3シリーズFSグループエラー As String = "D0063M0238"
    Private Const Adv4FS_MFS換気扇 As String = "D0063M0239"
    'Ver.2.1.7.0 T-TZZ-005_20 集中機器による新旧混在（SMMS-u), リリースチェック機能追加　2024/03/22
    Private Const Adv集中機器による新旧混在 As String = "D0063M0381"
    'Ver.2.1.17.0 SUS-THZ アラート/エラー修正
    Private Const DesSV_グループエラー統合 As String = "D0063M0442"
    Private Const AdvSV_グループエラー統合 As String = "D0063M0443"
    Private Const AdvSV_換気扇 As String = "D0063M0444"

#Region "Constructor"

    ''' <summary>
    ''' Stores the document shared by all lookups and starts with an empty name table, which is
    ''' filled later by AddNewName, LoadXml or Import.
    ''' </summary>
    Public Sub New(document As Document)
        _document = document
        'Ver.1.20.1 折れ管 2020.10.23 start
        _list = New Dictionary(Of String, Integer)()
        'Ver.1.20.1 折れ管 2020.10.23 end
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Default indexer that returns the number stored for a group name, or -1 when the name is
    ''' absent, so callers can test membership and read the number in one call. Example: with Group1
    ''' mapped to 1 and Group2 to 3, key("Group2") is 3 and key("X") is -1.
    ''' </summary>
    Default Public ReadOnly Property key(name As String) As Integer
        Get
            If _list.ContainsKey(name) Then
                Return _list(name)
            Else
                Return -1 '存在せず
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh ArrayList of DictionaryEntry items with Key as the name and Value as the
    ''' number, in the dictionary's enumeration order; callers may sort or edit the ArrayList
    ''' without changing the table.
    ''' </summary>
    Public ReadOnly Property List() As ArrayList
        Get
            Dim arr As New ArrayList
            For Each d As KeyValuePair(Of String, Integer) In _list
                'Ver.1.18.6 ソート機能追加 start
                arr.Add(New DictionaryEntry(d.Key, d.Value))
                'Ver.1.18.6 ソート機能追加 end
            Next
            Return arr
        End Get
    End Property

    ''' <summary>
    ''' for exchange to C1Command PropertyGrid Editor
    ''' </summary>
    Public ReadOnly Property Dict() As Dictionary(Of String, Integer)
        Get
            ' Hands out the internal dictionary itself rather than a copy, so edits made through
            ' it change this table directly and bypass the numbering rule in AddNewName.
            Return _list
        End Get
    End Property

#End Region

#Region "Methodes"

    ''' <summary>
    ''' Registers a group name and returns the name actually used. An empty or Nothing name is
    ''' replaced by a generated one: Group1 only when the table is empty, otherwise the first free
    ''' name from Group2 upward, so with just Alpha present the result is Group2, and with Group2
    ''' and Group3 present it is Group4. An existing name is returned unchanged and keeps its
    ''' number.
    ''' </summary>
    Public Function AddNewName(name As String) As String
        If String.IsNullOrEmpty(name) Then
            name = "Group1"
            If _list.Keys.Count > 0 Then
                Dim num As Integer = 2
                ' The loop ends because the table holds finitely many names and each pass tries
                ' the next counter value.
                Do
                    name = DefaultGroupName & num.ToString
                    If _list.Keys.Contains(name) = False Then
                        Exit Do
                    End If
                    num = num + 1
                Loop
            End If
        End If

        If Not _list.ContainsKey(name) Then
            Dim key As Integer = 1
            ' Max + 1 rather than Count + 1 keeps numbers unique after removals: with numbers 1
            ' and 3 left, Count + 1 would give 3 again, while Max + 1 gives 4. The first name in
            ' an empty table gets 1.
            If _list.Count > 0 Then key = _list.Values.Max + 1
            _list.Add(name, key)
        End If
        Return name
    End Function

    ''' <summary>
    ''' Drops the name from the table only; units that still carry the name keep it, and the lookups
    ''' below still find them because they match on the unit fields.
    ''' </summary>
    Public Sub Remove(name As String)
        If _list.ContainsKey(name) Then
            _list.Remove(name)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the indexer, this guards against Nothing and returns False instead of passing it to
    ''' the dictionary.
    ''' </summary>
    Public Function ContaintsName(name As String) As Boolean
        If name Is Nothing Then Return False
        Return _list.ContainsKey(name)
    End Function

    ''' <summary>
    ''' 待機電力最小の室内機(1台)選定時
    ''' 　全熱以外
    ''' </summary>
    ''' <param name="Name">グループ制御名</param>
    ''' <param name="withOutTsKey">除外システムキー：コピーシステムキー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetIndoorUnitList(name As String, withOutTsKey As Integer) As List(Of IndoorUnit)
        ' Collects group members from every tubing system except the one whose key equals
        ' withOutTsKey, then from the document's ForDesignIndoorUnits, which are added regardless
        ' of system key. Units set to Individual are skipped even if a name is left on them. The
        ' VB String = operator treats Nothing and an empty string as equal. A Nothing document or
        ' system collection yields an empty list, never Nothing.
        Dim retList As New List(Of IndoorUnit)
        If _document IsNot Nothing Then
            If _document.TubingSystems Is Nothing Then Return retList

            For Each s As TubingSystem In _document.TubingSystems
                If s.Key <> withOutTsKey Then
                    For Each u As IndoorUnit In s.IndoorUnits
                        If u.GroupControl <> GroupControlStats.Individual Then
                            If u.GroupName = name Then retList.Add(u) 'Visio:IndoorUnit
                        End If
                    Next
                End If
            Next

            ' Design-only units are appended after the system units, so they come last in the
            ' returned list.
            If _document.ForDesignIndoorUnits IsNot Nothing Then
                For Each u As IndoorUnit In _document.ForDesignIndoorUnits
                    If u.GroupControl <> GroupControlStats.Individual Then
                        If u.GroupName = name Then retList.Add(u)  'Visio:IndoorUnit
                    End If
                Next
            End If
        End If
        Return retList 'VisioIndoor + Visio:FA_IU
    End Function

    ''' <summary>
    ''' 待機電力最小の室内機(1台)選定時　TF
    ''' 　全熱以外
    ''' </summary>
    ''' <param name="name">グループ制御名</param>
    ''' <param name="withOutTsKey">除外システムキー：コピーシステムキー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' <history>Ver.1.20.1 2020.10.16 折れ管 </history>
    Public Function GetFlexAirInnerUnits(name As String, withOutTsKey As Integer) As List(Of IndoorUnit.FlexAirUnit)
        ' Gathers inner units from FlexAirUnits of each flex-air stand indoor unit, but only in
        ' PACKAGE systems whose SystemDivisionKey is 6000, 6001 or 6002 and whose key differs from
        ' withOutTsKey; other systems contribute nothing. Inner units match on their own GroupName
        ' and GroupState, not on the stand unit's group fields.
        Dim List As New List(Of IndoorUnit.FlexAirUnit)

        If _document IsNot Nothing AndAlso _document.TubingSystems IsNot Nothing Then
            'Ver.1.22.0 TF室内機グループ選定時に複数システムの情報がとれなかった修正
            Dim targetTsLst = From ts In _document.TubingSystems
                              Where ts.Key <> withOutTsKey AndAlso ts.Product = ProductEnum.PACKAGE AndAlso
                                    (ts.SystemDivisionKey = 6000 OrElse
                                     ts.SystemDivisionKey = 6001 OrElse
                                     ts.SystemDivisionKey = 6002)
            If targetTsLst.Any Then
                For Each s As TubingSystem In targetTsLst
                    Dim tfUnitLst = From iu In s.IndoorUnits
                                    Where iu.IsFlexAirStand
                    If tfUnitLst.Any Then
                        For Each tf As IndoorUnit In tfUnitLst
                            Dim fa As IEnumerable(Of IndoorUnit.FlexAirUnit) = From item In tf.FlexAirUnits.Values
                                                                              Where item.GroupName = name AndAlso
                                                                                    item.GroupState <> GroupControlStats.Individual
                            If fa.Any Then List.AddRange(fa)
                        Next
                    End If
                Next
            End If
        End If
        Return List
    End Function


    ''' <summary>
    ''' 待機電力最小の室内機(1台)選定時　全熱
    ''' </summary>
    ''' <param name="name">グループ制御名</param>
    ''' <param name="withOutTsKey">除外システムキー：コピーシステムキー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetVentilatorList(name As String, withOutTsKey As Integer) As List(Of Ventilator)
        ' Same filtering as GetIndoorUnitList applied to each system's Ventilators; there is no
        ' design-only list for ventilators.
        Dim retList As New List(Of Ventilator)
        If _document IsNot Nothing Then
            If _document.TubingSystems Is Nothing Then Return retList

            For Each s As TubingSystem In _document.TubingSystems
                If s.Key <> withOutTsKey Then
                    For Each v As Ventilator In s.Ventilators
                        If v.GroupControl <> GroupControlStats.Individual Then
                            If v.GroupName = name Then retList.Add(v)  'Visio:IndoorUnit
                        End If
                    Next
                End If
            Next
        End If
        Return retList 'VisioIndoor + Visio:FA_IU
    End Function

    ''' <summary>
    ''' 待機電力最小の室内機(複数台)選定時　全熱
    ''' </summary>
    ''' <param name="iuList">グループ制御室内機リスト</param>
    ''' <param name="withOutTsKey">除外システムキー：コピーシステムキー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetVentilatorListForIUList(iuList As List(Of IndoorUnit), withOutTsKey As Integer) As List(Of Ventilator)
        ' Finds ventilators tied to the given indoor units through shared group names, in three
        ' passes: collect the distinct keys of the units' systems, collect every non-individual
        ' group name used by any indoor unit in those systems, then return each non-individual
        ' ventilator in any non-excluded system whose GroupName is in that set. The set covers
        ' whole systems: if iuList holds one unit of system 5 and system 5 also has units in
        ' Group2, Group2 ventilators anywhere are returned.
        Dim ventList = New List(Of Ventilator)()

        If _document IsNot Nothing Then

            If _document.TubingSystems Is Nothing Then
                Return ventList
            End If

            '変数宣言
            Dim iuTsKeyList = New List(Of Integer)()
            Dim grpJoinIuList = New List(Of String)

            ' 選択済み室内機のグループ追加
            For Each iu As IndoorUnit In iuList
                ' Units without a tubing system are skipped, and so are units in the excluded
                ' system, so their systems add no group names.
                Dim tsk = 0
                If iu.TubingSystem IsNot Nothing Then
                    tsk = iu.TubingSystem.Key
                    If tsk <> withOutTsKey AndAlso iuTsKeyList.Contains(tsk) = False Then
                        iuTsKeyList.Add(tsk)
                    End If
                End If

            Next iu

            ' システム内で選択済みグループを結合する
            For Each key As Integer In iuTsKeyList
                ' Indexes TubingSystems by key; each key here came from a unit's own TubingSystem.
                Dim ts = _document.TubingSystems(key)
                For Each iu As IndoorUnit In ts.IndoorUnits
                    If iu.GroupControl <> GroupControlStats.Individual Then
                        If grpJoinIuList.Contains(iu.GroupName) = False Then
                            grpJoinIuList.Add(iu.GroupName)
                        End If
                    End If
                Next
            Next key

            For Each s As TubingSystem In _document.TubingSystems
                If s.Key <> withOutTsKey Then
                    For Each v As Ventilator In s.Ventilators
                        If v.GroupControl <> GroupControlStats.Individual Then
                            ' The Contains check together with Exit For puts a ventilator in the
                            ' list once even when several group names could match it.
                            If Not ventList.Contains(v) Then
                                For Each gn As String In grpJoinIuList
                                    If v.GroupName = gn Then
                                        ventList.Add(v)  'Visio:Ventilator
                                        Exit For 'For（gn)
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            Next
        End If
        Return ventList
    End Function

    ''' <summary>
    ''' 待機電力最小の室内機(1台)選定時　ERV
    ''' </summary>
    ''' <param name="Name">グループ制御名</param>
    ''' <param name="withOutTsKey">除外システムキー：コピーシステムキー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetERVKitList(name As String, withOutTsKey As Integer) As List(Of ERVKit)
        ' ERV-kit counterpart of GetVentilatorList: non-individual kits with the given name from
        ' systems other than withOutTsKey, in system order.
        Dim retList As New List(Of ERVKit)
        If _document IsNot Nothing Then
            If _document.TubingSystems Is Nothing Then Return retList

            For Each s As TubingSystem In _document.TubingSystems
                If s.Key <> withOutTsKey Then
                    For Each v As ERVKit In s.ERVKits
                        If v.GroupControl <> GroupControlStats.Individual Then
                            If v.GroupName = name Then retList.Add(v)  'Visio:IndoorUnit
                        End If
                    Next
                End If
            Next
        End If
        Return retList 'VisioIndoor + Visio:FA_IU
    End Function

    ''' <summary>
    ''' 待機電力最小の室内機(複数台)選定時　ERV
    ''' </summary>
    ''' <param name="iuList">グループ制御室内機リスト</param>
    ''' <param name="withOutTsKey">除外システムキー：コピーシステムキー</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetERVKitListForIUList(iuList As List(Of IndoorUnit), withOutTsKey As Integer) As List(Of ERVKit)
        ' Same three-pass join as GetVentilatorListForIUList, returning ERVKits: systems of the
        ' given units, then all group names in use in those systems, then matching kits from every
        ' non-excluded system without duplicates.
        Dim ventList = New List(Of ERVKit)()

        If _document IsNot Nothing Then

            If _document.TubingSystems Is Nothing Then
                Return ventList
            End If

            '変数宣言
            Dim iuTsKeyList = New List(Of Integer)()
            Dim grpJoinIuList = New List(Of String)

            ' 選択済み室内機のグループ追加
            For Each iu As IndoorUnit In iuList
                Dim tsk = 0
                If iu.TubingSystem IsNot Nothing Then
                    tsk = iu.TubingSystem.Key
                    If tsk <> withOutTsKey AndAlso iuTsKeyList.Contains(tsk) = False Then
                        iuTsKeyList.Add(tsk)
                    End If
                End If

            Next iu

            ' システム内で選択済みグループを結合する
            For Each key As Integer In iuTsKeyList
                Dim ts = _document.TubingSystems(key)
                For Each iu As IndoorUnit In ts.IndoorUnits
                    If iu.GroupControl <> GroupControlStats.Individual Then
                        If grpJoinIuList.Contains(iu.GroupName) = False Then
                            grpJoinIuList.Add(iu.GroupName)
                        End If
                    End If
                Next
            Next key

            For Each s As TubingSystem In _document.TubingSystems
                If s.Key <> withOutTsKey Then
                    For Each v As ERVKit In s.ERVKits
                        If v.GroupControl <> GroupControlStats.Individual Then
                            If Not ventList.Contains(v) Then
                                For Each gn As String In grpJoinIuList
                                    If v.GroupName = gn Then
                                        ventList.Add(v)  'Visio:ERVKit
                                        Exit For 'For（gn)
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            Next
        End If
        Return ventList
    End Function

    ''' <summary>
    ''' グループ制御名称が一致する室内機のヘッダー
    ''' </summary>
    ''' <param name="groupName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetHeaderUnit(groupName As String, Optional withoutTsKey As Integer = -1) As Object
        ' Returns the Header member of the group as an Object, searching system by system in
        ' collection order and, within a system, indoor units first with flex-air stands left out,
        ' then ventilators, then ERV kits; the first hit ends the search. Only when no system has
        ' one are ForDesignIndoorUnits checked, and there the stand test is not applied. Returns
        ' Nothing when there is no header; callers use TryCast because the result may be an
        ' IndoorUnit, Ventilator or ERVKit.
        Dim refObj As Object = Nothing
        For Each ts As TubingSystem In _document.TubingSystems
            If ts.Key <> withoutTsKey Then

                For Each iu As IndoorUnit In ts.IndoorUnits
                    If iu.IsFlexAirStand = False Then
                        If iu.GroupControl = GroupControlStats.Header Then
                            If iu.GroupName = groupName Then
                                refObj = iu
                                Exit For
                            End If
                        End If
                    End If
                Next
                ' Each Exit For above leaves only the inner loop, so these checks are what stop
                ' the outer system loop once a header is found.
                If Not refObj Is Nothing Then Exit For

                For Each vent As Ventilator In ts.Ventilators
                    If vent.GroupControl = GroupControlStats.Header AndAlso vent.GroupName = groupName Then
                        refObj = vent
                        Exit For
                    End If
                Next
                If Not refObj Is Nothing Then Exit For

                For Each erv As ERVKit In ts.ERVKits
                    If erv.GroupControl = GroupControlStats.Header AndAlso erv.GroupName = groupName Then
                        refObj = erv
                        Exit For
                    End If
                Next
                If Not refObj Is Nothing Then Exit For
            End If
        Next
        If refObj Is Nothing Then
            If _document.ForDesignIndoorUnits IsNot Nothing Then
                For Each iu As IndoorUnit In _document.ForDesignIndoorUnits
                    If iu.GroupControl = GroupControlStats.Header AndAlso iu.GroupName = groupName Then
                        refObj = iu
                        Exit For
                    End If
                Next
            End If
        End If
        Return refObj
    End Function

    Public Function CheckVentilatorHeader(groupName As String) As Boolean
        ' Reports whether any ventilator in any system, the copy system included, is the Header of
        ' the group; the loops run to the end and the result is True if at least one match is
        ' seen.
        Dim HeaderExist As Boolean = False
        For Each ts As TubingSystem In _document.TubingSystems
            For Each vent As Ventilator In ts.Ventilators
                If vent.GroupControl = GroupControlStats.Header _
                        AndAlso vent.GroupName = groupName Then
                    HeaderExist = True
                End If
            Next vent
        Next ts

        Return HeaderExist
    End Function

    ''' <summary>
    ''' 冷房専用,800形は、従属ヘッダーで選択された場合でも2台リモコンを倍率を1.0とします
    ''' </summary>
    Public Function GetHas2ndRemoteUnit(grpName As String, ByRef objType As ObjectTypeKeys,
                                        Optional withOutTsKey As Integer = -1) As Object

        ' Looks system by system for the one group member that carries the second remote
        ' controller and reports its kind through objType. A member qualifies when it is the
        ' Header with more than one remote controller or a Follwer with exactly one. For indoor
        ' units, ventilators and ERV kits a member is returned only when exactly one qualifies in
        ' that system; with two or more the search moves on to the next kind. Flex-air inner units
        ' qualify when grouped with Remocon2nd set, and the first wins. Otherwise objType is None
        ' and Nothing is returned.
        For Each ts As TubingSystem In _document.TubingSystems
            If ts.Key <> withOutTsKey Then

                '従属配管→室内機の場合
                Dim subIus = From iu In ts.IndoorUnits
                             Where iu.GroupName = grpName AndAlso
                                   ((iu.GroupControl = GroupControlStats.Header AndAlso iu.RemoteControllers.Count > 1) OrElse
                                    (iu.GroupControl = GroupControlStats.Follwer AndAlso iu.RemoteControllers.Count = 1))

                ' Any lets the empty case skip the count; Count = 1 is the rule. Example: a Header
                ' with 2 controllers plus a Follwer with 1 makes 2 matches, so no indoor unit is
                ' returned for this system.
                If subIus.Any AndAlso subIus.Count = 1 Then
                    objType = ObjectTypeKeys.室内機
                    Return subIus.First
                End If

                'FLEXAIR
                If ts.Product = ProductEnum.PACKAGE Then
                    ' Inner units are looked for only in PACKAGE systems with division keys 6000
                    ' to 6002, the same filter GetFlexAirInnerUnits uses.
                    Select Case ts.SystemDivisionKey
                        Case 6000 To 6002
                            Dim faIus = From iu In ts.IndoorUnits
                                        Where iu.IsFlexAirStand
                            If faIus.Any Then
                                For Each faIu As IndoorUnit In faIus
                                    For Each fa As IndoorUnit.FlexAirUnit In faIu.FlexAirUnits.Values
                                        If fa.GroupName = grpName AndAlso fa.GroupState <> GroupControlStats.Individual AndAlso
                                           fa.Remocon2nd IsNot Nothing Then
                                            objType = ObjectTypeKeys.FLEXAIR内部室内機
                                            Return fa
                                        End If
                                    Next
                                Next
                            End If
                    End Select
                End If

                '全熱の場合
                Dim vents = From vent In ts.Ventilators
                            Where vent.GroupName = grpName AndAlso
                                  ((vent.GroupControl = GroupControlStats.Header AndAlso vent.RemoteControllers.Count > 1) OrElse
                                   (vent.GroupControl = GroupControlStats.Follwer AndAlso vent.RemoteControllers.Count = 1))
                If vents.Any AndAlso vents.Count = 1 Then
                    objType = ObjectTypeKeys.全熱交換ユニット
                    Return vents.First
                End If

                'ERV
                Dim ervs = From erv In ts.ERVKits
                           Where erv.GroupName = grpName AndAlso
                                 ((erv.GroupControl = GroupControlStats.Header AndAlso erv.RemoteControllers.Count > 1) OrElse
                                  (erv.GroupControl = GroupControlStats.Follwer AndAlso erv.RemoteControllers.Count = 1))
                If ervs.Any AndAlso ervs.Count = 1 Then
                    objType = ObjectTypeKeys.ERVKit
                    Return ervs.First
                End If

            End If
        Next

        objType = ObjectTypeKeys.None
        Return Nothing
    End Function

#Region "Serialize to Xml"

    ''' <summary>
    ''' for IndoorUnit Copy redo mode
    ''' </summary>
    ''' <param name="item"></param>
    ''' <remarks></remarks>
    Public Sub Import(item As IndoorUnitGroups)
        ' Replaces the table with the other instance's entries, keeping their numbers; only the
        ' name table is copied and _document stays as it is.
        _list.Clear()
        For Each l As KeyValuePair(Of String, Integer) In item._list
            _list.Add(l.Key, l.Value)
        Next
    End Sub

#Region " 親要素が電磁弁であることをチェック "
    '100mは必ず電磁弁の下流側に接続されることがkeyとなる。
    ''' <param name="item">チェック対象室内機</param>
    ''' <param name="loopChkList">内部処理用ループチェックリスト</param>
    ''' <remarks>ループ探索用のloopChkListは外部から与えない。未指定時 Nothing 設定する</remarks>
    Private Function GetConnectFS(item As Object, Optional ByRef loopChkList As List(Of Object) = Nothing) As FlowSelector

        ' Walks upstream through InItems until a FlowSelector is met and returns it, or Nothing
        ' when the walk ends at a main tube, at an item with an unexpected number of inputs, at a
        ' type not listed, or at an object already visited. loopChkList is shared by the whole
        ' recursion so a cycle in the piping stops the walk; callers leave it out and a new list
        ' is created on the first call.
        If loopChkList Is Nothing Then loopChkList = New List(Of Object)
        If loopChkList.Contains(item) Then Return Nothing 'ループ発見
        ' The item is recorded before the Nothing test, so a second path reaching an object
        ' already seen returns Nothing for that path.
        loopChkList.Add(item)

        Dim FS As FlowSelector = Nothing
        If item Is Nothing Then Return FS

        Select Case GetObjectType(item)
            Case ObjectTypeKeys.室内機
                Dim iu As IndoorUnit = item
                ' An indoor unit is followed upstream only when it has exactly one input;
                ' otherwise the walk yields Nothing.
                If iu.InItems.Count = 1 Then   '室内機はInItems.Countは必ず1
                    FS = GetConnectFS(iu.InItems(0), loopChkList)
                End If

            Case ObjectTypeKeys.電磁弁
                FS = item

            Case ObjectTypeKeys.配管
                Dim tubeItem As Tube = item
                ' A main tube ends the walk with Nothing, so units fed straight from the main line
                ' have no upstream FlowSelector.
                If Not tubeItem.IsMainTube Then
                    If tubeItem.InItems.Count = 1 Then  '電磁弁と配管両方に接続している場合、入り側は必ず1
                        FS = GetConnectFS(tubeItem.InItems(0), loopChkList)
                    End If
                End If

            Case ObjectTypeKeys.分岐菅
                Dim branchItem As Branch = item
                ' For a branch, the first input that yields a FlowSelector wins; once FS is set,
                ' later inputs are not walked.
                For Each ibranch In branchItem.InItems 'InItems.Count = 1
                    If FS Is Nothing Then
                        FS = GetConnectFS(ibranch, loopChkList)
                    End If
                Next

            Case ObjectTypeKeys.ヘッダー
                Dim header As HeaderJoint = item
                ' For headers, risers and shutoff valves every input is walked and FS holds the
                ' result of the last one.
                For Each iheader In header.InItems
                    FS = GetConnectFS(iheader, loopChkList)
                Next

            Case ObjectTypeKeys.立ち管
                Dim rizer As Riser = item
                If rizer.InItems.Count > 0 Then
                    For Each irizer In rizer.InItems
                        FS = GetConnectFS(irizer, loopChkList)
                    Next
                End If

            ' A shutoff valve is passed through rather than returned, so the walk continues above
            ' it toward a FlowSelector.
            Case ObjectTypeKeys.シャットオフバルブ
                Dim shf As ShutoffValve = item
                For Each bkv In shf.InItems
                    FS = GetConnectFS(bkv, loopChkList)
                Next

        End Select

        Return FS
    End Function
#End Region

#Region " 親要素がシャットオフバルブであることをチェック "
    ''' <summary>
    ''' シャットオフバルブを下位に存在する室内機が接続しているユニットをリストアップ
    ''' </summary>
    ''' <param name="item">チェック対象室内機</param>
    ''' <param name="loopChkList">内部処理用ループチェックリスト</param>
    ''' <remarks></remarks>
    Private Function GetConnectShutoffValve(item As Object _
            , Optional ByRef loopChkList As List(Of Object) = Nothing) As ShutoffValve

        ' Mirror of GetConnectFS that stops at a ShutoffValve instead: FlowSelectors are walked
        ' through, a main tube, a cycle or an unlisted type gives Nothing, and for items with
        ' several inputs the last input's result is kept. ErrorCheck uses it to test whether group
        ' members sit below the same valve.
        If loopChkList Is Nothing Then loopChkList = New List(Of Object)
        If loopChkList.Contains(item) Then Return Nothing 'ループ発見
        loopChkList.Add(item)
        Dim bkv As ShutoffValve = Nothing
        If item Is Nothing Then Return bkv

        Select Case GetObjectType(item)
            Case ObjectTypeKeys.室内機
                Dim data As IndoorUnit = item
                If data.InItems.Count = 1 Then   '室内機はInItems.Countは必ず1
                    bkv = GetConnectShutoffValve(data.InItems(0), loopChkList)
                End If

            Case ObjectTypeKeys.電磁弁
                Dim data As FlowSelector = item
                For Each ibranch In data.InItems 'InItems.Count = 1
                    bkv = GetConnectShutoffValve(ibranch, loopChkList)
                Next

            Case ObjectTypeKeys.配管
                Dim data As Tube = item
                If Not data.IsMainTube Then
                    If data.InItems.Count = 1 Then  '電磁弁と配管両方に接続している場合、入り側は必ず1
                        bkv = GetConnectShutoffValve(data.InItems(0), loopChkList)
                    End If
                End If

            Case ObjectTypeKeys.分岐菅
                Dim data As Branch = item
                ' A branch here keeps the last input's result, whereas GetConnectFS keeps the
                ' first one found.
                For Each ibranch In data.InItems 'InItems.Count = 1
                    bkv = GetConnectShutoffValve(ibranch, loopChkList)
                Next

            Case ObjectTypeKeys.ヘッダー
                Dim data As HeaderJoint = item
                For Each iheader In data.InItems
                    bkv = GetConnectShutoffValve(iheader, loopChkList)
                Next

            Case ObjectTypeKeys.立ち管
                Dim data As Riser = item
                If data.InItems.Count > 0 Then
                    For Each irizer In data.InItems
                        bkv = GetConnectShutoffValve(irizer, loopChkList)
                    Next
                End If

            Case ObjectTypeKeys.シャットオフバルブ
                bkv = item

        End Select

        Return bkv
    End Function
#End Region

#Region "Verifying FlowSelector(800形, 900形) Addr Max connections"

#Region " FlowSelector_100mに接続している場合のポート番号取得 "
    ''' <summary>
    ''' 室内機に接続しているFS(接続ポート番号)を取得
    ''' </summary>
    ''' <param name="iu">室内機シェイプ</param>
    ''' <param name="fs">フローセレクタ:100m管に繋がっている事が前提(chk AddrMaxConnections)</param>
    ''' <returns>FS ポート番号 失敗時:-1</returns>
    ''' <remarks></remarks>
    Private Function GetIuConnectFsPortNumber(ByVal iu As IndoorUnit, ByVal fs As FlowSelector) As Integer

        'Ver.2.1.0.0 T-TBA-004_19 H-LINK(R32)の接続台数のエラーチェック追加 2023/07/06
        Dim retNum As Integer = -1
        Dim portNumberList As List(Of Integer) = Me.GetIuConnectFsPortNumberList(iu, fs)
        If portNumberList.Count >= 1 Then
            retNum = portNumberList.Item(0)
        End If
        Return retNum

    End Function

    ''' <summary>
    ''' 室内機に接続しているFS(接続ポート番号リスト)を取得
    ''' </summary>
    ''' <param name="iu">室内機オブジェクト</param>
    ''' <param name="fs">フローセレクタ:100m管に繋がっている事が前提(chk AddrMaxConnections)</param>
    ''' <returns>FS ポート番号リスト 失敗時:空リスト</returns>
    ''' <remarks></remarks>
    Private Function GetIuConnectFsPortNumberList(ByVal iu As IndoorUnit, ByVal fs As FlowSelector) As List(Of Integer)

        'Ver.2.1.0.0 T-TBA-004_19 H-LINK(R32)の接続台数のエラーチェック追加 2023/07/06
        Dim retNum As Integer = -1
        ' Returns the port numbers at which the unit's feed tube is attached to fs, or an empty
        ' list when an argument is missing, the unit has no system, fs is not a multi selector, or
        ' the unit's nearest upstream selector is not fs.
        Dim retNumList As New List(Of Integer)

        If iu Is Nothing OrElse fs Is Nothing OrElse iu.TubingSystem Is Nothing Then Return retNumList
        If fs.Master Is Nothing OrElse fs.Master.IsMulti = False Then Return retNumList

        Dim chkList = New List(Of Object)()
        ' chkList receives objects from FindUpperFSUnit; the filter below keeps only a Tube among
        ' them whose single input is rootFs, the tube leaving the selector on this unit's side.
        Dim rootFs = iu.TubingSystem.Connection.FindUpperFSUnit(iu, chkList)
        If rootFs Is Nothing OrElse rootFs IsNot fs Then Return retNumList

        Dim inItems = chkList.Where(Function(obj As Object)
                                        Dim tubeItem = TryCast(obj, Tube)
                                        If tubeItem Is Nothing Then Return False
                                        If tubeItem.InItems.Count = 1 Then
                                            Dim upperFs = TryCast(tubeItem.InItems(0), FlowSelector)
                                            If upperFs Is Nothing Then Return False
                                            If upperFs Is rootFs Then Return True
                                        End If
                                        Return False
                                    End Function)

        ' Without such a tube there is nothing to measure against the port points, so the list
        ' stays empty.
        If inItems.Any = False Then Return retNumList

        ' Function points from index 2 upward are treated as ports, so port = point index - 2: a
        ' tube touching point 5 is on port 3. Only the first matching tube is measured, and every
        ' point it touches is added in ascending order, so touching points 4 and 5 gives 2 and 3.
        For i As Integer = 2 To CType(fs.Shape, SdoShape).FunctionPoints.Count - 1
            Dim point As SdoPoint = CType(fs.Shape, SdoShape).FunctionPoints(i).Location
            If CType(inItems.First, Tube).CheckConnection(point) Then
                retNum = i - 2
                retNumList.Add(retNum)
            Else
                '処理なし:pass
            End If
        Next

        Return retNumList

    End Function
#End Region

#Region " FS_Port番号室内機接続リスト(chk AddrMaxConnections) "
    ''' <summary>
    ''' ポート番号(0～13)からデータ管指定で接続する室内機(下流の下端に位置するもの)をリストアップする
    ''' </summary>
    ''' <param name="portNumber">0～13(接続取得用)</param>
    ''' <returns>success:ポートに繋がれる下端室内機リスト failure(ポート番号ミス,I連結architecture[recursive100m])リスト:NOTHNG</returns>
    ''' <remarks></remarks>
    Private Function GetFsPortBottomIndoorUnitList(fs As FlowSelector, portNumber As Integer) As List(Of IndoorUnit)

        ' Returns the bottom indoor units fed from one port of a multi selector, or Nothing when
        ' fs is missing or not multi or the port lies outside 0 to 13.
        If fs Is Nothing OrElse fs.Master Is Nothing OrElse fs.Master.IsMulti = False Then Return Nothing

        '0～13
        If portNumber < 0 OrElse 13 < portNumber Then Return Nothing
        Dim measurePoint As Integer = 0
        '100出力ポート(2～15)(0～7,8～11(※3ポート非表示)を参照
        measurePoint = 2 + portNumber '3ポート非表示スキップ:2(+1)
        Dim outPortConnect As Tube = Nothing
        Dim jointPoint As SdoPoint = CType(fs.Shape, SdoShape).FunctionPoints(measurePoint).Location '接続ポイント

        ' The first outgoing tube touching that point is taken; if none does, outPortConnect stays
        ' Nothing and is passed on as is.
        For Each outItem As Object In fs.OutItems
            Dim temp As Tube = TryCast(outItem, Tube)
            If temp IsNot Nothing AndAlso temp.CheckConnection(jointPoint) Then
                outPortConnect = temp
                Exit For
            End If
        Next

        Dim typeList As New Dictionary(Of ObjectTypeKeys, List(Of Integer))
        ' The lookup goes through the first tubing system's Connection, not the selector's own
        ' system; typeList is created only to satisfy the call.
        Return _document.TubingSystems.First().Connection.GetBottomConnectedIndoorUnits(outPortConnect, typeList)

    End Function
#End Region

#End Region

#End Region

    ''' <summary>
    ''' グループ制御解除時のグループ化割り当てデフォルト処理
    ''' </summary>
    ''' <param name="groupName">グループ名称</param>
    ''' <remarks></remarks>
    Public Sub ResetGroupControl(ByVal groupName As String)
        ' Dissolves a group by returning every member to Individual. Indoor units also lose group
        ' name, remote controllers, schedule timer, wireless sender and centralized address, and a
        ' DX kit gets back the controller included with its master; inner flex-air units lose name
        ' and state and drop Remocon2nd when Remocon1st is empty; ventilators and ERV kits turn
        ' Individual and lose their centralized address but keep GroupName. The name stays in this
        ' table.
        Dim iuList As List(Of IndoorUnit), vLst As List(Of Ventilator), ervLst As List(Of ERVKit)
        Dim fa As List(Of IndoorUnit.FlexAirUnit)

        '向き情報消去で呼ばれる場合がある
        '↑↑削除では呼ばれない（GROUPを参照している情報がなくなるため）

        If _document IsNot Nothing AndAlso _document.TubingSystems IsNot Nothing Then
            ' Member lists come through _document.IndoorUnitGroups with -1 as the excluded key.
            ' Since the first pass makes every member Individual, the lookups on later passes
            ' return empty lists and the loop over t does no further work.
            For Each t As TubingSystem In _document.TubingSystems
                iuList = _document.IndoorUnitGroups.GetIndoorUnitList(groupName, -1)
                fa = _document.IndoorUnitGroups.GetFlexAirInnerUnits(groupName, -1)
                vLst = _document.IndoorUnitGroups.GetVentilatorList(groupName, -1)
                ervLst = _document.IndoorUnitGroups.GetERVKitList(groupName, -1)

                For Each iu As IndoorUnit In iuList
                    iu.GroupControl = GroupControlStats.Individual
                    iu.GroupName = String.Empty
                    iu.RemoteControllers.Clear()
                    iu.ScheduleTimer = Nothing
                    iu.WirelessSender = Nothing
                    ' IncludeRemoteController is read from Master(False) for every unit but added
                    ' back only for DX kits, after the list was cleared above.
                    Dim rc = iu.Master(False).IncludeRemoteController
                    If rc IsNot Nothing AndAlso iu.IsDxKit Then
                        iu.RemoteControllers.Add(rc)
                    End If
                    iu.Address.CentralizationAddress = String.Empty
                    'Ver.2.0.1.0 No.[1312] 2018/12/10 start
                    CentralControl.UpdateControllerAddress(iu)
                    'Ver.2.0.1.0 End
                Next iu

                For Each f As IndoorUnit.FlexAirUnit In fa
                    f.GroupState = GroupControlStats.Individual
                    f.GroupName = String.Empty
                    If f.Remocon1st Is Nothing AndAlso Not f.Remocon2nd Is Nothing Then
                        f.Remocon2nd = Nothing '再セットで消える
                    End If
                Next f

                For Each v As Ventilator In vLst
                    v.GroupControl = GroupControlStats.Individual
                    v.Address.CentralizationAddress = String.Empty
                    'Ver.2.0.1.0 No.[1312] 2018/12/10 start
                    CentralControl.UpdateControllerAddress(v)
                    'Ver.2.0.1.0 End
                Next v

                For Each erv As ERVKit In ervLst
                    erv.GroupControl = GroupControlStats.Individual
                    erv.Address.CentralizationAddress = String.Empty
                    'Ver.2.0.1.0 No.[1312] 2018/12/10 start
                    CentralControl.UpdateControllerAddress(erv)
                    'Ver.2.0.1.0 End
                Next
            Next t
        End If
    End Sub

#Region "SetAddress"

    Public Sub AddressClearMsgBox()
        '削除の場合、グループ制御による影響は考慮しない。INDIIDUALによる対応
    End Sub

#End Region

    ''' <summary>
    ''' Fills placeholders in place: $1 with limit, $2 with the group name, $3 with count and $4
    ''' with the system name. A placeholder stays when its argument is 0 or empty, so callers pass
    ''' only what the message uses. Example: limit 8, grpName Group2 and count 10 turn "$2: $3
    ''' units, limit $1" into "Group2: 10 units, limit 8".
    ''' </summary>
    Private Sub ReplaceErrAdvice(ByRef text As String,
                                 Optional limit As Integer = 0,
                                 Optional grpName As String = "",
                                 Optional count As Integer = 0,
                                 Optional tsName As String = "")
        If text.Length = 0 Then Exit Sub
        If limit > 0 Then text = text.Replace("$1", limit.ToString)
        If grpName <> "" Then text = text.Replace("$2", grpName)
        If count > 0 Then text = text.Replace("$3", count.ToString)
        If tsName <> "" Then text = text.Replace("$4", tsName)
    End Sub

#End Region

#Region "Serialize to Xml"

    ''' <summary>
    ''' Rebuilds the table from the item elements AppendXml writes, clearing it first so loading
    ''' replaces rather than merges. A child that throws while being read is skipped silently, and a
    ''' repeated name keeps the number of its first occurrence.
    ''' </summary>
    Public Sub LoadXml(parent As XmlElement)
        _list.Clear()
        For Each xe As XmlElement In parent.ChildNodes
            Try
                Dim key As String = XmlTools.GetValue(xe, "Name")
                Dim num As Integer = ConvertValue.ToInt(XmlTools.GetValue(xe, "Number"))
                If Not _list.ContainsKey(key) Then _list.Add(key, num)

            Catch ex As Exception
            End Try
        Next xe
    End Sub

    ''' <summary>
    ''' Writes one item element per entry with Name and Number children in enumeration order;
    ''' nothing already in parent is removed, so writing twice to one parent repeats the entries.
    ''' </summary>
    Public Sub AppendXml(parent As XmlElement)
        Dim sub_node As XmlElement
        For Each l As KeyValuePair(Of String, Integer) In _list
            sub_node = XmlTools.AppendElement(parent, "item")
            XmlTools.AppendValue(sub_node, "Name", l.Key)
            XmlTools.AppendValue(sub_node, "Number", l.Value.ToString)
        Next l
    End Sub

#End Region

#Region "Error Check"

    Public Sub ErrorCheck()
        ' Recomputes every group-setting error in stages: drop old GroupSetting entries and find
        ' the copy system, check each group's count against its limit, flag groups split across
        ' selectors or valves, post one consolidated entry per system and kind, then run each
        ' system's own check and the leak-detector check. Without a resource utility all error
        ' lists are left unchanged.
        Dim rm As ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
        If rm Is Nothing Then Exit Sub

        ' A system whose Text repeats an earlier one is taken as the copy and left out of most
        ' lookups below. Example: systems A with key 1, B with key 2 and A with key 3 give
        ' copyTsKey 3; with no repeated text it stays -1; with several repeats the last one found
        ' is kept.
        Dim keyList = New Dictionary(Of String, Integer)()
        Dim copyTsKey = -1
        For Each s As TubingSystem In _document.TubingSystems
            If keyList.ContainsKey(s.Text) Then
                copyTsKey = s.Key
            Else
                keyList.Add(s.Text, s.Key)
            End If

            If s.ErrorLists.Count > 0 Then
                ' Removal runs from the last index down so RemoveAt does not shift entries still
                ' to be visited; only GroupSetting entries go, errors of other types stay.
                For i As Integer = s.ErrorLists.Count - 1 To 0 Step -1
                    If s.ErrorLists.ItemAt(i).ErrorTypeKey = ErrorListTypeKeys.GroupSetting Then
                        s.ErrorLists.RemoveAt(i)
                        Continue For
                    Else
                        '処理なし:Continue For
                    End If
                Next i
            End If
        Next

        Dim activeSysList As New List(Of TubingSystem) '非選択系統
        'グループ化連結台数チェック
        For Each key As String In Me._list.Keys
            ' The default limit is 8. It becomes 7 when the group's header is an indoor unit with
            ' exactly two remote controllers in a 3-way system whose nearest upstream selector is
            ' multi or has SeriesKey 4.
            Dim addrLimit = 8 '室内機単体の最大接続台数
            Dim refObj As Object = Me.GetHeaderUnit(key)
            If refObj IsNot Nothing Then
                Dim refIu = TryCast(refObj, IndoorUnit)
                If refIu IsNot Nothing AndAlso refIu.RemoteControllers.Count = 2 Then

                    Dim ts = refIu.OwnerCollection.TubingSystem
                    If ts.is3way Then
                        Dim upperFs = ts.Connection.FindUpperFSUnit(refIu, Nothing)
                        If upperFs IsNot Nothing AndAlso upperFs.Master IsNot Nothing Then
                            If upperFs.Master.IsMulti = True OrElse upperFs.Master.SeriesKey = 4 Then
                                addrLimit = 7
                            End If
                        End If
                    End If
                End If

            End If

            ' Members of the copy system are left out of the indoor unit count and of the
            ' ventilator join used by the limit lookup.
            Dim chkIuList As List(Of IndoorUnit) = Me.GetIndoorUnitList(key, copyTsKey)
            Dim chkNo As Integer = 0
            Dim ventList As List(Of Ventilator) = Me.GetVentilatorListForIUList(chkIuList, copyTsKey)
            Dim addrLimitByAB As Integer = TubingSystemErrorCheck.GetCentralControllerLimitedGroupByAB(_document, chkIuList, ventList)
            ' The limit from GetCentralControllerLimitedGroupByAB replaces the local one except
            ' when the local value is 7 and that result is 8, which keeps 7. So local 7 with 6
            ' gives 6, and local 8 with 8 gives 8.
            If addrLimitByAB <> 8 OrElse addrLimit <> 7 Then
                addrLimit = addrLimitByAB
            End If

            ' A limit of 7 is final. Otherwise a group for which CheckR32 is True gets 9,
            ' replacing the earlier value, and a group with any member below a flow selector or
            ' shutoff valve loses one: 9 becomes 8 and 8 becomes 7.
            If addrLimit <> 7 Then
                'Ver.2.1.3.0 R32の最大接続台数追加対応 Start
                If Me.CheckR32(chkIuList) Then
                    addrLimit = 9
                End If
                'Ver.2.1.3.0 R32の最大接続台数追加対応 End
                If Me.CheckFS_Minus(chkIuList) Then
                    addrLimit = addrLimit - 1
                End If
            End If

            ' Each indoor unit adds its master's ControlBoardCount when it has a master with
            ' boards; otherwise a DX kit adds GetDxControllerCount and any other unit adds 1.
            ' Example: a master with 2 boards, a DX kit reporting 3 and a plain unit add up to 6.
            For Each iu As IndoorUnit In chkIuList
                If iu.Master(False) Is Nothing OrElse iu.Master(False).ControlBoardCount = 0 Then
                    If iu.IsDxKit Then
                        'DXキットの場合の計算処理
                        chkNo = chkNo + iu.GetDxControllerCount
                    Else
                        chkNo = chkNo + 1
                    End If
                Else
                    chkNo = chkNo + iu.Master(False).ControlBoardCount
                    Dim boardKey = iu.Master(False).ControlBoardCount
                End If
            Next iu

            ' Inner flex-air units, ventilators and ERV kits are counted with -1 as the excluded
            ' key, while the indoor unit list leaves out the copy system. Example: 6 from indoor
            ' units plus 1 ventilator gives 7.
            chkNo += Me.GetFlexAirInnerUnits(key, -1).Count
            chkNo += Me.GetVentilatorList(key, -1).Count
            chkNo += Me.GetERVKitList(key, -1).Count

            ' A count of 1 means only the header is in the group and gives a Warning; a count over
            ' the limit gives a Critical entry. A group with no counted members, or with no header
            ' found, gets nothing here. The entry is attached to the header object in the header's
            ' own system.
            If chkNo = 1 OrElse chkNo > addrLimit Then
                If refObj IsNot Nothing Then
                    Dim activeTs As TubingSystem = Nothing
                    Dim objType As ObjectTypeKeys = GetObjectType(refObj)
                    Select Case objType
                        Case ObjectTypeKeys.室内機
                            Dim iu As IndoorUnit = refObj
                            activeTs = iu.OwnerCollection.TubingSystem
                        Case ObjectTypeKeys.FLEXAIR内部室内機
                            Dim iuFa As IndoorUnit.FlexAirUnit = refObj
                            Dim sk As Integer = iuFa.SystemKey
                            If _document.TubingSystems.Contains(sk) Then
                                activeTs = _document.TubingSystems(sk)
                            End If
                        Case ObjectTypeKeys.全熱交換ユニット
                            Dim vent As Ventilator = refObj
                            activeTs = vent.OwnerCollection.TubingSystem
                        Case ObjectTypeKeys.ERVKit
                            Dim erv As ERVKit = refObj
                            activeTs = erv.OwnerCollection.TubingSystem
                    End Select
                    If activeTs IsNot Nothing Then
                        Dim grpTitle As String = rm.GetString(Desグループ制御エラー)
                        Dim grpAdvice As String = ""
                        If chkNo = 1 Then
                            Dim Er As ErrorListItem = activeTs.ErrorLists.Add(ErrorListTypeKeys.GroupSetting, grpTitle,
                                                                              ErrorLevelKeys.Warning, refObj)
                            grpAdvice = rm.GetString(Advグループヘッダのみ)
                            ReplaceErrAdvice(grpAdvice, grpName:=key)
                            Er.SubMessage = grpAdvice
                        ElseIf chkNo > addrLimit Then
                            Dim Er As ErrorListItem =
                                activeTs.ErrorLists.Add(ErrorListTypeKeys.GroupSetting, grpTitle,
                                                        ErrorLevelKeys.Critical, refObj)
                            grpAdvice = rm.GetString(Advグループ8台以上)
                            ReplaceErrAdvice(grpAdvice, limit:=addrLimit, grpName:=key, count:=chkNo)
                            'Ver.2.1.7.0 T-TZZ-005_20 集中機器による新旧混在（SMMS-u), リリースチェック機能追加　2024/03/22
                            Dim addrAdvice2 As String = "" '集中機器による新旧混在
                            ' When CheckMixedLinkFactor reports mixing through a central
                            ' controller, a second advice text is appended after a space.
                            If TubingSystemErrorCheck.CheckMixedLinkFactor(_document, chkIuList, ventList)(TubingSystemErrorCheck.MixedLinkElement.CentralController) = True Then
                                addrAdvice2 = rm.GetString(Adv集中機器による新旧混在)
                                grpAdvice = grpAdvice & " " & addrAdvice2
                            End If
                            'Ver.2.1.7.0 End
                            Er.SubMessage = grpAdvice
                        End If
                        If activeTs IsNot _document.ActiveSystem Then
                            If activeSysList.Contains(activeTs) = False Then activeSysList.Add(activeTs)
                        End If
                    End If
                End If
            End If
        Next key

        ' Each dictionary maps a system to the objects to report in it, without duplicates: grpErr
        ' for groups split across selectors, ventErr for grouped ventilators or ERV kits where two
        ' or more members share one selector or port, and the sv pair for the same two findings
        ' under shutoff valves.
        Dim grpErr As New Dictionary(Of TubingSystem, List(Of Object))
        Dim ventErr As New Dictionary(Of TubingSystem, List(Of Object))
        Dim svGrpErr As New Dictionary(Of TubingSystem, List(Of Object))
        Dim svVentErr As New Dictionary(Of TubingSystem, List(Of Object))

        '3分岐FSの下流側のグループ制御チェック
        For Each tsys As TubingSystem In _document.TubingSystems
            ' 3-way stage: non-multi selectors with SeriesKey 3 or 5 in 3-way systems other than
            ' the copy. A group is examined when at least two units hang below such a selector and
            ' some of them are grouped.
            If tsys.Key <> copyTsKey AndAlso tsys.SystemDivision IsNot Nothing AndAlso tsys.SystemDivision.Is3way Then
                For Each fs As FlowSelector In tsys.FlowSelectors
                    If fs.Master IsNot Nothing Then
                        If fs.Master.SeriesKey = 3 OrElse fs.Master.SeriesKey = 5 Then
                            If Not fs.Master.IsMulti Then
                                Dim bottomIus As List(Of IndoorUnit) = tsys.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                                If bottomIus.Count > 1 Then
                                    Dim grpNames As New List(Of String)
                                    For Each bu As IndoorUnit In bottomIus
                                        ' Group names are collected once per selector, in the
                                        ' order their units are found below it.
                                        If bu.GroupControl <> GroupControlStats.Individual AndAlso Not grpNames.Contains(bu.GroupName) Then
                                            grpNames.Add(bu.GroupName)
                                        End If
                                    Next
                                    For Each gn As String In grpNames
                                        Dim grpIus As List(Of IndoorUnit) = Me.GetIndoorUnitList(gn, copyTsKey)
                                        Dim inCnt As Integer = 0
                                        For Each gu As IndoorUnit In grpIus
                                            If bottomIus.Contains(gu) Then
                                                inCnt += 1
                                            End If
                                        Next
                                        Dim ventFlg As Boolean = False
                                        Dim fsFlg As Boolean = False
                                        ' Two or more members under this one selector put every
                                        ' ventilator and ERV kit of the group in ventErr under its
                                        ' own system; the group's indoor units are added further
                                        ' down.
                                        If inCnt > 1 Then
                                            For Each v As Ventilator In Me.GetVentilatorList(gn, copyTsKey)
                                                If Not ventErr.ContainsKey(v.OwnerCollection.TubingSystem) Then
                                                    ventErr.Add(v.OwnerCollection.TubingSystem, New List(Of Object))
                                                End If
                                                If Not ventErr(v.OwnerCollection.TubingSystem).Contains(v) Then
                                                    ventErr(v.OwnerCollection.TubingSystem).Add(v)
                                                End If
                                                ventFlg = True
                                            Next
                                            For Each erv As ERVKit In Me.GetERVKitList(gn, copyTsKey)
                                                If Not ventErr.ContainsKey(erv.OwnerCollection.TubingSystem) Then
                                                    ventErr.Add(erv.OwnerCollection.TubingSystem, New List(Of Object))
                                                End If
                                                If Not ventErr(erv.OwnerCollection.TubingSystem).Contains(erv) Then
                                                    ventErr(erv.OwnerCollection.TubingSystem).Add(erv)
                                                End If
                                                ventFlg = True
                                            Next
                                        End If
                                        ' A member outside this selector's subtree marks the group
                                        ' as split when it has no upstream selector and is
                                        ' cooling-only, or when its upstream selector is another
                                        ' one with SeriesKey 3 or 5.
                                        If bottomIus.Count > 1 Then
                                            For Each gu As IndoorUnit In grpIus
                                                If Not bottomIus.Contains(gu) Then
                                                    Dim upperFs As FlowSelector = GetConnectFS(gu)
                                                    If upperFs Is Nothing Then
                                                        If gu.IsCoolingOnly Then
                                                            fsFlg = True
                                                            Exit For
                                                        End If
                                                    ElseIf upperFs IsNot fs AndAlso upperFs.Master IsNot Nothing Then
                                                        If upperFs.Master.SeriesKey = 3 OrElse upperFs.Master.SeriesKey = 5 Then
                                                            fsFlg = True
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
                                        ' The header is recorded only when GetHeaderUnit returns
                                        ' an indoor unit; the other members are recorded under
                                        ' their own systems, so one split group can produce
                                        ' entries in several systems.
                                        If fsFlg OrElse ventFlg Then
                                            Dim header As IndoorUnit = TryCast(Me.GetHeaderUnit(gn), IndoorUnit)
                                            If header IsNot Nothing AndAlso header.TubingSystem IsNot Nothing Then
                                                If fsFlg Then
                                                    If Not grpErr.ContainsKey(header.TubingSystem) Then
                                                        grpErr.Add(header.TubingSystem, New List(Of Object))
                                                    End If
                                                    If Not grpErr(header.TubingSystem).Contains(header) Then
                                                        grpErr(header.TubingSystem).Add(header)
                                                    End If
                                                End If
                                                If ventFlg Then
                                                    If Not ventErr.ContainsKey(header.TubingSystem) Then
                                                        ventErr.Add(header.TubingSystem, New List(Of Object))
                                                    End If
                                                    If Not ventErr(header.TubingSystem).Contains(header) Then
                                                        ventErr(header.TubingSystem).Add(header)
                                                    End If
                                                End If
                                            End If
                                            For Each gu As IndoorUnit In Me.GetIndoorUnitList(gn, copyTsKey)
                                                If gu IsNot header AndAlso gu.TubingSystem IsNot Nothing Then
                                                    If fsFlg Then
                                                        If Not grpErr.ContainsKey(gu.TubingSystem) Then
                                                            grpErr.Add(gu.TubingSystem, New List(Of Object))
                                                        End If
                                                        If Not grpErr(gu.TubingSystem).Contains(gu) Then
                                                            grpErr(gu.TubingSystem).Add(gu)
                                                        End If
                                                    End If
                                                    If ventFlg Then
                                                        If Not ventErr.ContainsKey(gu.TubingSystem) Then
                                                            ventErr.Add(gu.TubingSystem, New List(Of Object))
                                                        End If
                                                        If Not ventErr(gu.TubingSystem).Contains(gu) Then
                                                            ventErr(gu.TubingSystem).Add(gu)
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next

        'マルチFS・FS・シャットオフバルブの下流側のグループ制御チェック
        For Each tsys As TubingSystem In _document.TubingSystems
            ' Second stage, for every non-copy system with a division: multi selectors are checked
            ' port by port, single selectors with SeriesKey 4 or 1 as a whole, then shutoff
            ' valves.
            If tsys.Key <> copyTsKey AndAlso tsys.SystemDivision IsNot Nothing Then
                For Each fs As FlowSelector In tsys.FlowSelectors
                    If fs.Master IsNot Nothing Then
                        If fs.Master.IsMulti Then
                            ' When isAdjoin is True, a group may also use neighbouring ports (a
                            ' gap of 1, or a gap of 2 with a member below the port between);
                            ' otherwise all members must share the same lowest port.
                            Dim isAdjoin As Boolean = fs.Master.SeriesKey = 1 OrElse fs.Master.SeriesKey = 5
                            If fs.OutItems.Count > 0 Then
                                ' Twelve slots, ports 0 to 11, are prepared so every port has a
                                ' list even when fewer tubes leave the selector; slot i is filled
                                ' from the i-th entry of OutItems, so slots follow that
                                ' collection's order.
                                Dim maxPort As Integer = 11
                                Dim portIus As New Dictionary(Of Integer, List(Of IndoorUnit))
                                For idx As Integer = 0 To maxPort
                                    portIus.Add(idx, New List(Of IndoorUnit))
                                Next
                                For outIdx As Integer = 0 To fs.OutItems.Count - 1
                                    portIus(outIdx) = tsys.Connection.GetBottomConnectedIndoorUnits(fs.OutItems(outIdx), Nothing)
                                Next
                                For port As Integer = 0 To maxPort
                                    Dim grpNames As New List(Of String)
                                    For Each pu As IndoorUnit In portIus(port)
                                        If pu.GroupControl <> GroupControlStats.Individual AndAlso Not grpNames.Contains(pu.GroupName) Then
                                            grpNames.Add(pu.GroupName)
                                        End If
                                    Next
                                    For Each gn As String In grpNames
                                        Dim ventFlg As Boolean = False
                                        Dim grpIus As List(Of IndoorUnit) = Me.GetIndoorUnitList(gn, copyTsKey)
                                        Dim inCnt As Integer = 0
                                        For Each gu As IndoorUnit In grpIus
                                            If portIus(port).Contains(gu) Then
                                                inCnt += 1
                                            End If
                                        Next
                                        ' Two or more members below the same port flag the group's
                                        ' ventilators and ERV kits, as in the 3-way stage.
                                        If inCnt > 1 Then
                                            For Each v As Ventilator In Me.GetVentilatorList(gn, copyTsKey)
                                                If Not ventErr.ContainsKey(v.OwnerCollection.TubingSystem) Then
                                                    ventErr.Add(v.OwnerCollection.TubingSystem, New List(Of Object))
                                                End If
                                                If Not ventErr(v.OwnerCollection.TubingSystem).Contains(v) Then
                                                    ventErr(v.OwnerCollection.TubingSystem).Add(v)
                                                End If
                                                ventFlg = True
                                            Next
                                            For Each erv As ERVKit In Me.GetERVKitList(gn, copyTsKey)
                                                If Not ventErr.ContainsKey(erv.OwnerCollection.TubingSystem) Then
                                                    ventErr.Add(erv.OwnerCollection.TubingSystem, New List(Of Object))
                                                End If
                                                If Not ventErr(erv.OwnerCollection.TubingSystem).Contains(erv) Then
                                                    ventErr(erv.OwnerCollection.TubingSystem).Add(erv)
                                                End If
                                                ventFlg = True
                                            Next
                                        End If

                                        '接続ポートの連続性チェック
                                        Dim isSequential As Boolean = True
                                        Dim portList As New List(Of Integer)
                                        For Each gu As IndoorUnit In grpIus
                                            Dim numList As List(Of Integer) = Me.GetIuConnectFsPortNumberList(gu, fs)
                                            Dim firstNo As Integer = -1
                                            If numList.Count >= 1 Then
                                                firstNo = numList(0)
                                            End If
                                            portList.Add(firstNo)
                                            For k As Integer = 1 To numList.Count - 1
                                                If numList(k - 1) <> numList(k) - 1 Then
                                                    isSequential = False
                                                    Exit For
                                                End If
                                            Next
                                            If Not isSequential Then
                                                portList.Clear()
                                                Exit For
                                            End If
                                        Next
                                        ' After sorting, neighbours may differ by 0 always, by 1
                                        ' only with isAdjoin, and by 2 only with isAdjoin and a
                                        ' group member among the units below the port between; a
                                        ' larger gap or any -1 fails. Example: lowest ports 2 and
                                        ' 4 pass only if port 3 feeds a member of the group.
                                        portList.Sort()
                                        Dim prevPort As Integer = -1
                                        For Each portNo As Integer In portList
                                            If portNo < 0 Then
                                                isSequential = False
                                                Exit For
                                            End If
                                            If prevPort >= 0 Then
                                                Dim diff As Integer = Math.Abs(portNo - prevPort)
                                                If diff <= 1 Then
                                                    If diff = 1 AndAlso Not isAdjoin Then
                                                        isSequential = False
                                                        Exit For
                                                    End If
                                                ElseIf diff = 2 Then
                                                    If Not isAdjoin Then
                                                        isSequential = False
                                                        Exit For
                                                    End If
                                                    Dim betweenIus As List(Of IndoorUnit) = Me.GetFsPortBottomIndoorUnitList(fs, portNo - 1)
                                                    Dim found As Boolean = False
                                                    For Each bu As IndoorUnit In betweenIus
                                                        For Each gu As IndoorUnit In grpIus
                                                            If gu Is bu Then
                                                                found = True
                                                                Exit For
                                                            End If
                                                        Next
                                                        If found Then Exit For
                                                    Next
                                                    If Not found Then
                                                        isSequential = False
                                                        Exit For
                                                    End If
                                                Else
                                                    isSequential = False
                                                    Exit For
                                                End If
                                            End If
                                            Dim portBottomIus As List(Of IndoorUnit) = Me.GetFsPortBottomIndoorUnitList(fs, portNo)
                                            ' sameCnt counts members whose lowest port is this
                                            ' one; it must equal the units below the port, so a
                                            ' port also feeding a unit outside the group fails.
                                            ' Example: port 4 feeds 2 units but only 1 member
                                            ' starts there, so isSequential becomes False.
                                            Dim sameCnt As Long = portList.LongCount(Function(p) p = portNo)
                                            If portBottomIus.Count <> sameCnt Then
                                                isSequential = False
                                                Exit For
                                            End If
                                            prevPort = portNo
                                        Next

                                        ' A member marks the group as split when it has no
                                        ' upstream selector and is cooling-only, sits below a
                                        ' different selector, or, when the ports are not
                                        ' sequential, also appears under another port of this
                                        ' selector.
                                        Dim otherFlg As Boolean = False
                                        For Each gu As IndoorUnit In grpIus
                                            Dim upperFs As FlowSelector = GetConnectFS(gu)
                                            If upperFs Is Nothing Then
                                                If gu.IsCoolingOnly Then
                                                    otherFlg = True
                                                End If
                                            ElseIf upperFs IsNot fs Then
                                                otherFlg = True
                                            ElseIf Not isSequential Then
                                                For otherPort As Integer = 0 To maxPort
                                                    If otherPort <> port AndAlso portIus(otherPort).Contains(gu) Then
                                                        otherFlg = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            If otherFlg Then Exit For
                                        Next

                                        If otherFlg OrElse ventFlg Then
                                            Dim header As IndoorUnit = TryCast(Me.GetHeaderUnit(gn), IndoorUnit)
                                            If header IsNot Nothing AndAlso header.TubingSystem IsNot Nothing Then
                                                If otherFlg Then
                                                    If Not grpErr.ContainsKey(header.TubingSystem) Then
                                                        grpErr.Add(header.TubingSystem, New List(Of Object))
                                                    End If
                                                    If Not grpErr(header.TubingSystem).Contains(header) Then
                                                        grpErr(header.TubingSystem).Add(header)
                                                    End If
                                                End If
                                                If ventFlg Then
                                                    If Not ventErr.ContainsKey(header.TubingSystem) Then
                                                        ventErr.Add(header.TubingSystem, New List(Of Object))
                                                    End If
                                                    If Not ventErr(header.TubingSystem).Contains(header) Then
                                                        ventErr(header.TubingSystem).Add(header)
                                                    End If
                                                End If
                                            End If
                                            For Each gu As IndoorUnit In Me.GetIndoorUnitList(gn, copyTsKey)
                                                If gu IsNot header AndAlso gu.TubingSystem IsNot Nothing Then
                                                    If otherFlg Then
                                                        If Not grpErr.ContainsKey(gu.TubingSystem) Then
                                                            grpErr.Add(gu.TubingSystem, New List(Of Object))
                                                        End If
                                                        If Not grpErr(gu.TubingSystem).Contains(gu) Then
                                                            grpErr(gu.TubingSystem).Add(gu)
                                                        End If
                                                    End If
                                                    If ventFlg Then
                                                        If Not ventErr.ContainsKey(gu.TubingSystem) Then
                                                            ventErr.Add(gu.TubingSystem, New List(Of Object))
                                                        End If
                                                        If Not ventErr(gu.TubingSystem).Contains(gu) Then
                                                            ventErr(gu.TubingSystem).Add(gu)
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Next
                                Next
                            End If
                        ElseIf fs.Master.SeriesKey = 4 OrElse fs.Master.SeriesKey = 1 Then
                            ' Single selectors with SeriesKey 4 or 1 are checked as a whole: a
                            ' member below another non-multi selector, or a cooling-only member
                            ' with none, marks the group as split; a member under a multi selector
                            ' elsewhere does not.
                            Dim bottomIus As List(Of IndoorUnit) = tsys.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                            Dim grpNames As New List(Of String)
                            For Each bu As IndoorUnit In bottomIus
                                If bu.GroupControl <> GroupControlStats.Individual AndAlso Not grpNames.Contains(bu.GroupName) Then
                                    grpNames.Add(bu.GroupName)
                                End If
                            Next
                            For Each gn As String In grpNames
                                Dim ventFlg As Boolean = False
                                Dim grpIus As List(Of IndoorUnit) = Me.GetIndoorUnitList(gn, copyTsKey)
                                Dim inCnt As Integer = 0
                                For Each gu As IndoorUnit In grpIus
                                    If bottomIus.Contains(gu) Then
                                        inCnt += 1
                                    End If
                                Next
                                If inCnt > 1 Then
                                    For Each v As Ventilator In Me.GetVentilatorList(gn, copyTsKey)
                                        If Not ventErr.ContainsKey(v.OwnerCollection.TubingSystem) Then
                                            ventErr.Add(v.OwnerCollection.TubingSystem, New List(Of Object))
                                        End If
                                        If Not ventErr(v.OwnerCollection.TubingSystem).Contains(v) Then
                                            ventErr(v.OwnerCollection.TubingSystem).Add(v)
                                        End If
                                        ventFlg = True
                                    Next
                                    For Each erv As ERVKit In Me.GetERVKitList(gn, copyTsKey)
                                        If Not ventErr.ContainsKey(erv.OwnerCollection.TubingSystem) Then
                                            ventErr.Add(erv.OwnerCollection.TubingSystem, New List(Of Object))
                                        End If
                                        If Not ventErr(erv.OwnerCollection.TubingSystem).Contains(erv) Then
                                            ventErr(erv.OwnerCollection.TubingSystem).Add(erv)
                                        End If
                                        ventFlg = True
                                    Next
                                End If
                                Dim fsFlg As Boolean = False
                                For Each gu As IndoorUnit In Me.GetIndoorUnitList(gn, copyTsKey)
                                    If gu.TubingSystem IsNot Nothing Then
                                        Dim upperFs As FlowSelector = GetConnectFS(gu)
                                        If upperFs Is Nothing Then
                                            If gu.IsCoolingOnly Then
                                                fsFlg = True
                                                Exit For
                                            End If
                                        ElseIf upperFs IsNot fs AndAlso upperFs.Master IsNot Nothing AndAlso Not upperFs.Master.IsMulti Then
                                            fsFlg = True
                                            Exit For
                                        End If
                                    End If
                                Next
                                If fsFlg OrElse ventFlg Then
                                    Dim header As IndoorUnit = TryCast(Me.GetHeaderUnit(gn), IndoorUnit)
                                    If header IsNot Nothing AndAlso header.TubingSystem IsNot Nothing Then
                                        If fsFlg Then
                                            If Not grpErr.ContainsKey(header.TubingSystem) Then
                                                grpErr.Add(header.TubingSystem, New List(Of Object))
                                            End If
                                            If Not grpErr(header.TubingSystem).Contains(header) Then
                                                grpErr(header.TubingSystem).Add(header)
                                            End If
                                        End If
                                        If ventFlg Then
                                            If Not ventErr.ContainsKey(header.TubingSystem) Then
                                                ventErr.Add(header.TubingSystem, New List(Of Object))
                                            End If
                                            If Not ventErr(header.TubingSystem).Contains(header) Then
                                                ventErr(header.TubingSystem).Add(header)
                                            End If
                                        End If
                                    End If
                                    For Each gu As IndoorUnit In Me.GetIndoorUnitList(gn, copyTsKey)
                                        If gu IsNot header AndAlso gu.TubingSystem IsNot Nothing Then
                                            If fsFlg Then
                                                If Not grpErr.ContainsKey(gu.TubingSystem) Then
                                                    grpErr.Add(gu.TubingSystem, New List(Of Object))
                                                End If
                                                If Not grpErr(gu.TubingSystem).Contains(gu) Then
                                                    grpErr(gu.TubingSystem).Add(gu)
                                                End If
                                            End If
                                            If ventFlg Then
                                                If Not ventErr.ContainsKey(gu.TubingSystem) Then
                                                    ventErr.Add(gu.TubingSystem, New List(Of Object))
                                                End If
                                                If Not ventErr(gu.TubingSystem).Contains(gu) Then
                                                    ventErr(gu.TubingSystem).Add(gu)
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    End If
                Next

                'シャットオフバルブ
                For Each sv As ShutoffValve In tsys.ShutoffValves
                    If sv.Master IsNot Nothing Then
                        ' Shutoff-valve stage: the same ventilator rule and split rule as for
                        ' selectors, with GetConnectShutoffValve as the upstream walk; results go
                        ' to the sv dictionaries so they are reported with their own texts.
                        Dim svIus As List(Of IndoorUnit) = tsys.Connection.GetBottomConnectedIndoorUnits(sv, Nothing)
                        Dim grpNames As New List(Of String)
                        For Each bu As IndoorUnit In svIus
                            If bu.GroupControl <> GroupControlStats.Individual AndAlso Not grpNames.Contains(bu.GroupName) Then
                                grpNames.Add(bu.GroupName)
                            End If
                        Next
                        For Each gn As String In grpNames
                            Dim ventFlg As Boolean = False
                            Dim grpIus As List(Of IndoorUnit) = Me.GetIndoorUnitList(gn, copyTsKey)
                            Dim inCnt As Integer = 0
                            For Each gu As IndoorUnit In grpIus
                                If svIus.Contains(gu) Then
                                    inCnt += 1
                                End If
                            Next
                            If inCnt > 1 Then
                                For Each v As Ventilator In Me.GetVentilatorList(gn, copyTsKey)
                                    If Not svVentErr.ContainsKey(v.OwnerCollection.TubingSystem) Then
                                        svVentErr.Add(v.OwnerCollection.TubingSystem, New List(Of Object))
                                    End If
                                    If Not svVentErr(v.OwnerCollection.TubingSystem).Contains(v) Then
                                        svVentErr(v.OwnerCollection.TubingSystem).Add(v)
                                    End If
                                    ventFlg = True
                                Next
                                For Each erv As ERVKit In Me.GetERVKitList(gn, copyTsKey)
                                    If Not svVentErr.ContainsKey(erv.OwnerCollection.TubingSystem) Then
                                        svVentErr.Add(erv.OwnerCollection.TubingSystem, New List(Of Object))
                                    End If
                                    If Not svVentErr(erv.OwnerCollection.TubingSystem).Contains(erv) Then
                                        svVentErr(erv.OwnerCollection.TubingSystem).Add(erv)
                                    End If
                                    ventFlg = True
                                Next
                            End If
                            Dim chkIus As List(Of IndoorUnit) = Me.GetIndoorUnitList(gn, copyTsKey)
                            Dim svFlg As Boolean = False
                            ' A member below a different valve that has a Master, or a
                            ' cooling-only member with no valve above it, marks the group as split
                            ' for this valve.
                            For Each gu As IndoorUnit In chkIus
                                If gu.TubingSystem IsNot Nothing Then
                                    Dim upperSv As ShutoffValve = GetConnectShutoffValve(gu)
                                    If upperSv Is Nothing Then
                                        If gu.IsCoolingOnly Then
                                            svFlg = True
                                            Exit For
                                        End If
                                    ElseIf upperSv IsNot sv AndAlso upperSv.Master IsNot Nothing Then
                                        svFlg = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If svFlg OrElse ventFlg Then
                                Dim header As IndoorUnit = TryCast(Me.GetHeaderUnit(gn), IndoorUnit)
                                If header IsNot Nothing AndAlso header.TubingSystem IsNot Nothing Then
                                    If svFlg Then
                                        If Not svGrpErr.ContainsKey(header.TubingSystem) Then
                                            svGrpErr.Add(header.TubingSystem, New List(Of Object))
                                        End If
                                        If Not svGrpErr(header.TubingSystem).Contains(header) Then
                                            svGrpErr(header.TubingSystem).Add(header)
                                        End If
                                    End If
                                    If ventFlg Then
                                        If Not svVentErr.ContainsKey(header.TubingSystem) Then
                                            svVentErr.Add(header.TubingSystem, New List(Of Object))
                                        End If
                                        If Not svVentErr(header.TubingSystem).Contains(header) Then
                                            svVentErr(header.TubingSystem).Add(header)
                                        End If
                                    End If
                                End If
                                For Each gu As IndoorUnit In Me.GetIndoorUnitList(gn, copyTsKey)
                                    If gu IsNot header AndAlso gu.TubingSystem IsNot Nothing Then
                                        If svFlg Then
                                            If Not svGrpErr.ContainsKey(gu.TubingSystem) Then
                                                svGrpErr.Add(gu.TubingSystem, New List(Of Object))
                                            End If
                                            If Not svGrpErr(gu.TubingSystem).Contains(gu) Then
                                                svGrpErr(gu.TubingSystem).Add(gu)
                                            End If
                                        End If
                                        If ventFlg Then
                                            If Not svVentErr.ContainsKey(gu.TubingSystem) Then
                                                svVentErr.Add(gu.TubingSystem, New List(Of Object))
                                            End If
                                            If Not svVentErr(gu.TubingSystem).Contains(gu) Then
                                                svVentErr(gu.TubingSystem).Add(gu)
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Next

        ' One Critical entry per system and dictionary is attached to the first recorded object,
        ' with the object count appended to the advice: three objects give "(x3)". A system can
        ' therefore receive up to four such entries.
        Dim errTitle As String = ""
        Dim errAdvice As String = ""
        For Each k_v In grpErr
            errTitle = rm.GetString(Desグループエラー統合)
            Dim Er As ErrorListItem = k_v.Key.ErrorLists.Add(ErrorListTypeKeys.GroupSetting, errTitle,
                                                            ErrorLevelKeys.Critical, k_v.Value.First)
            errAdvice = rm.GetString(Advグループエラー統合) & "(x" & k_v.Value.Count.ToString & ")"
            Er.SubMessage = errAdvice
            If k_v.Key IsNot _document.ActiveSystem Then
                If activeSysList.Contains(k_v.Key) = False Then activeSysList.Add(k_v.Key)
            End If
        Next

        ' Ventilator findings from all selector stages share one entry per system, with their own
        ' advice text.
        For Each k_v In ventErr
            errTitle = rm.GetString(Desグループエラー統合)
            Dim Er As ErrorListItem = k_v.Key.ErrorLists.Add(ErrorListTypeKeys.GroupSetting, errTitle,
                                                            ErrorLevelKeys.Critical, k_v.Value.First)
            errAdvice = rm.GetString(Adv4FS_MFS換気扇) & "(x" & k_v.Value.Count.ToString & ")"
            Er.SubMessage = errAdvice
            If k_v.Key IsNot _document.ActiveSystem Then
                If activeSysList.Contains(k_v.Key) = False Then activeSysList.Add(k_v.Key)
            End If
        Next

        'Ver.2.1.17.0 SUS-THZ アラート/エラー修正
        For Each k_v In svGrpErr
            errTitle = rm.GetString(DesSV_グループエラー統合)
            Dim Er As ErrorListItem = k_v.Key.ErrorLists.Add(ErrorListTypeKeys.GroupSetting, errTitle,
                                                            ErrorLevelKeys.Critical, k_v.Value.First)
            errAdvice = rm.GetString(AdvSV_グループエラー統合) & "(x" & k_v.Value.Count.ToString & ")"
            Er.SubMessage = errAdvice
            If k_v.Key IsNot _document.ActiveSystem Then
                If activeSysList.Contains(k_v.Key) = False Then activeSysList.Add(k_v.Key)
            End If
        Next

        For Each k_v In svVentErr
            errTitle = rm.GetString(DesSV_グループエラー統合)
            Dim Er As ErrorListItem = k_v.Key.ErrorLists.Add(ErrorListTypeKeys.GroupSetting, errTitle,
                                                            ErrorLevelKeys.Critical, k_v.Value.First)
            errAdvice = rm.GetString(AdvSV_換気扇) & "(x" & k_v.Value.Count.ToString & ")"
            Er.SubMessage = errAdvice
            If k_v.Key IsNot _document.ActiveSystem Then
                If activeSysList.Contains(k_v.Key) = False Then activeSysList.Add(k_v.Key)
            End If
        Next
        'Ver.2.1.17.0 End

        Dim items = New List(Of TubingSystem)()
        ' LC and RAC systems get the LC group check, which runs TotalErrorCheck itself only when
        ' it adds an entry; every other system runs TotalErrorCheck here. items records the LC and
        ' RAC systems already handled.
        For Each ts As TubingSystem In _document.TubingSystems
            If Not items.Contains(ts) Then
                If ts.IsLC OrElse ts.IsRAC Then
                    ErrorCheck_LC_IndoorunitGroup(ts)
                    items.Add(ts)
                Else
                    ts.ErrorCheckClass.TotalErrorCheck()
                End If
            End If
        Next
        'check for LD + Remoコン, then Error
        Me.CheckLD_RMC(copyTsKey)

    End Sub

    'judgment FS3way Group Control
    Private Function FS3GrpJudgmentMain(tsList As IEnumerable(Of TubingSystem),
                                        fs3UnderError As Dictionary(Of TubingSystem, Object)) As Boolean
        Return True
    End Function

    'judgment FS3way Group Control
    Private Function FS3GrpJudgmentSub(ts As TubingSystem, fsList As IEnumerable(Of FlowSelector),
                                       ByRef fs3UnderError As Dictionary(Of TubingSystem, Object)) As Boolean

        If ts Is Nothing Then Return False
        If fsList.Any = False Then Return False
        For Each fs As FlowSelector In fsList
            If fs3UnderError.ContainsKey(ts) Then Exit For
            Dim fsBottomIuList = ts.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)

            Dim u100mIndoorUnitLst = From idu In fsBottomIuList
                                     Where idu IsNot Nothing
            If u100mIndoorUnitLst.Count > 1 Then

                Dim IUlist = From idu In u100mIndoorUnitLst
                             Where idu IsNot Nothing AndAlso idu.GroupControl <> GroupControlStats.Follwer
                             Group By GroupControl = idu.GroupControl Into Count()
                             Select GroupControl, Count
                Dim stat = False
                For Each igrp In IUlist
                    If igrp.GroupControl = Nothing Then
                        'true
                        stat = True
                    ElseIf igrp.GroupControl = GroupControlStats.Header Then
                        If igrp.Count > 1 Then stat = True
                    End If
                    If stat = True Then Exit For
                Next

                If stat = True Then
                    If Not fs3UnderError.ContainsKey(ts) Then
                        fs3UnderError.Add(ts, fs)
                        Exit For
                    Else
                        Exit For 'Next ts(outside loop)
                    End If
                Else
                    Dim eachStatList = From idu In u100mIndoorUnitLst
                                       Where idu IsNot Nothing AndAlso idu.GroupControl = GroupControlStats.Follwer

                    Dim egroupNameList = From idu In eachStatList
                                         Group By GroupName = idu.GroupName Into First()
                                         Select GroupName
                    If egroupNameList.Count > 1 Then
                        If Not fs3UnderError.ContainsKey(ts) Then
                            '分岐元のFS、or、分岐元のValveに対してエラー出す
                            fs3UnderError.Add(ts, fs)
                            Exit For
                        End If
                    Else
                        '処理なし
                    End If

                End If
            ElseIf u100mIndoorUnitLst.Count = 1 Then
                '処理なし
            End If
        Next

        Return fs3UnderError.ContainsKey(ts)

    End Function

    '条件
    'LC、RAC系統＋PACKAGE:系統内/SIMPLEX:複数グループ制御台数

    '分岐数で最初の１台をグルーピングチェック
    '２台目からは確認してもグループ比較無し0412


    Public Sub ErrorCheck_LC_IndoorunitGroup(ByVal ts As TubingSystem)
        ' Group rule for LC and RAC systems, judged from the first indoor unit. SplitSingle: an
        ' error only when that unit is grouped with an empty name. Package, MultiFreon and
        ' MultiYPod: an error when it is Individual, grouped with an empty name, or when not every
        ' unit in the system shares its group name. Other LC types get no entry. Example: four
        ' units with the first and two others in Group1 give an error.
        If ts.IsLC OrElse ts.IsRAC Then

            '+++LCスコープ：室内機のグループチェック

            Dim rm As ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
            If rm Is Nothing Then Exit Sub
            Dim iuListLC As IndoorUnits = ts.IndoorUnits
            Dim n As Integer = iuListLC.Count
            ' A system with no indoor units is left alone, which also keeps First below from being
            ' called on an empty collection.
            If n = 0 Then Exit Sub

            Dim fastIu As IndoorUnit = iuListLC.First

            '単系統:グループ化 vs 複数系統:群管理
            Dim isGrpErr As Boolean = False
            Select Case ts.LcType
                Case LCType.SplitSingle
                    Select Case fastIu.GroupControl
                        Case GroupControlStats.Individual
                            'エラーはない
                            isGrpErr = False
                        Case GroupControlStats.Header, GroupControlStats.Follwer
                            'グループ名が空の場合エラーである
                            isGrpErr = (fastIu.GroupName = "")
                        Case Else
                            '処理なし:pass
                    End Select

                Case LCType.Package, LCType.MultiFreon, LCType.MultiYPod
                    Select Case fastIu.GroupControl
                        Case GroupControlStats.Individual
                            'エラーはある
                            isGrpErr = True
                        Case GroupControlStats.Header, GroupControlStats.Follwer
                            'グループ化空ならエラー
                            If fastIu.GroupName = "" Then
                                isGrpErr = True
                            Else
                                ' nullCnt counts units carrying the first unit's name whatever
                                ' their GroupControl; the check passes only when it equals n.
                                Dim nullCnt As Integer = iuListLC.Where(Function(x) x.GroupName = fastIu.GroupName).Count
                                Dim isAllGrp As Boolean = (n = nullCnt)

                                isGrpErr = (Not isAllGrp)
                            End If
                        Case Else
                            '処理なし:pass
                    End Select

                Case Else
                    '処理なし:pass
            End Select

            'エラー追加
            If isGrpErr Then

                ' When called from ErrorCheck, this is the only place an LC or RAC system's
                ' TotalErrorCheck runs.
                Dim errTitle As String = rm.GetString("D0063M0260")
                Dim Er As ErrorListItem = ts.ErrorLists.Add(ErrorListTypeKeys.GroupSetting, errTitle, ErrorLevelKeys.Critical, fastIu)

                Dim errAdvice As String = rm.GetString("D0063M0261")
                Er.SubMessage = errAdvice

                '***エラーチェック
                ts.ErrorCheckClass.TotalErrorCheck()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Flags groups that combine a leak detector with too many remote controllers: members outside
    ''' the copy system are scanned in order, adding up units with HasLeakDetector and their
    ''' controllers, and the group fails as soon as a detector has been seen and detectors plus
    ''' controllers exceed 2. Example: a unit with a detector and 1 controller gives 2, still
    ''' allowed; a second unit with 1 controller makes 3 and fails.
    ''' </summary>
    Private Sub CheckLD_RMC(ByVal copyTsKey As Integer)
        'LD+RMC300以降は不可
        For Each k As String In Me._list.Keys
            Dim ventList As List(Of IndoorUnit) = Me.GetIndoorUnitList(k, copyTsKey)
            Dim ldCount As Integer = 0
            Dim rmcCount As Integer = 0
            Dim errEnable As Boolean = False
            For Each iu As IndoorUnit In ventList

                If iu.HasLeakDetector = True Then
                    ldCount += 1
                End If

                ' Controllers of every scanned member count, not only those of the units with a
                ' detector.
                rmcCount += iu.RemoteControllers.Count

                If ldCount > 0 AndAlso ldCount + rmcCount > 2 Then
                    errEnable = True
                    Exit For
                End If

            Next iu

            If errEnable Then
                'ヘッダの存在する系統にのみ出力する
                Dim refIu As IndoorUnit = TryCast(Me.GetHeaderUnit(k, copyTsKey), IndoorUnit)
                If refIu IsNot Nothing Then
                    Dim iuTs As TubingSystem = refIu.TubingSystem
                    If iuTs IsNot Nothing Then
                        Const ERRTITLE As String = "D0063M0445"
                        Const ERRADVICE As String = "D0063M0446"

                        Dim titleText As String = MultiLanguageUtility.ResourceUtility.GetInstance().GetString(ERRTITLE)
                        Dim adviceText As String = MultiLanguageUtility.ResourceUtility.GetInstance().GetString(ERRADVICE)
                        If Not iuTs.ErrorLists.ContaintsItem(titleText, adviceText) Then
                            iuTs.ErrorLists.Add(ErrorListTypeKeys.GroupSetting, titleText, ErrorLevelKeys.Critical, refIu).SubMessage = adviceText
                        End If
                    End If
                End If
            End If
        Next k

    End Sub

    'Ver.2.1.4.0 2022/02/05
    Private Function CheckFS_Minus(ByVal chkIuList As Object) As Boolean
        ' True as soon as any member with a system has an upstream FlowSelector or ShutoffValve
        ' found by its system's Connection; members without a system are ignored. ErrorCheck
        ' lowers the limit by one in that case.
        Dim flg As Boolean = False
        For Each iu As IndoorUnit In chkIuList
            If iu.TubingSystem IsNot Nothing Then
                If iu.TubingSystem.Connection.FindUpperFSUnit(iu, Nothing) IsNot Nothing Then
                    flg = True
                    Exit For
                End If
                If iu.TubingSystem.Connection.FindUpperShutoffValve(iu, Nothing) IsNot Nothing Then
                    flg = True
                    Exit For
                End If
            End If
        Next
        Return flg
    End Function

    'Ver.2.1.3.0 R32の最大接続台数追加対応 Start
    Private Function CheckR32(ByVal chkIuList As Object) As Boolean
        ' True when some member's system category is one of the three SystemTypeKeys values
        ' listed, but a member whose system division has a nonzero AgeNumber makes the result
        ' False at once, even after an earlier match. Members without a system or division are
        ' ignored. Example: a matching first member followed by one with AgeNumber 1 gives False.
        Dim flg As Boolean = False
        For Each iu As IndoorUnit In chkIuList
            If iu.TubingSystem IsNot Nothing Then
                If iu.TubingSystem.SystemDivision IsNot Nothing Then
                    If iu.TubingSystem.SystemDivision.AgeNumber <> 0 Then '新形式
                        flg = False
                        Exit For
                    End If

                    Dim grpKey = iu.TubingSystem.SystemDivision.SystemCategoryKey
                    'Ver.2.2.1.0 TASK-009_18 暫定対応　R32冷媒のH-LINK1組(12台)追加対応 2022/03/15
                    If grpKey = SystemTypeKeys.Mini_SMMS_R32_BCU OrElse grpKey = SystemTypeKeys.Mini_SMMS_R32_CH_BOX_VAM OrElse grpKey = SystemTypeKeys.MiNi_SMMS_R32 Then
                        flg = True
                    End If
                End If
            End If
        Next
        Return flg
    End Function

#End Region

End Class
