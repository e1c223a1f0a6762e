' Holds the tube and tubing-system collections of a document and the per-system container for
' capacity results. Tubes creates Tube items by key and keeps a reference to the TubingSystem that
' owns them. TubingSystemCalcResult stores capacity totals in two-element arrays indexed by
' CoolHeatKeys. TubingSystems builds unique names and copy names for systems and raises an event
' when the active system changes. It runs error checks across all systems in a fixed order and
' removes dependent print and background entries when a system is deleted. It also drops temporary
' or duplicate systems around save and load.
Imports MultiLanguageUtility

<Serializable()> _
Public Class Tubes
    Inherits SpgDocumentCountKeyCollectionBase(Of Tubes, Tube)

    ''' <summary>
    ''' Because the field is NonSerialized, a deserialized Tubes has Nothing here until something
    ''' sets it again.
    ''' </summary>
    <NonSerialized()> _
    Private _ts As TubingSystem = Nothing

#Region "コンストラクタ"

    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(document)
        _objectType = ObjectTypeKeys.配管
        _ts = ts
    End Sub

#End Region

#Region "プロパティ"

    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
    End Property

#End Region

#Region "メソッド"

    ''' <summary>
    ''' Each item the base collection creates is a Tube that receives this collection as its owner,
    ''' along with its key.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New Tube(Me, key)
    End Function

    ''' <summary>
    ''' Nothing happens once the collection is marked disposed. Each tube's Shape is set to Nothing
    ''' before the tube is disposed, so no tube is disposed while still holding its shape. The tubes
    ''' are not removed from items.
    ''' </summary>
    Public Sub DisposeItems()
        If disposed = False Then
            For Each tu As Tube In items
                tu.Shape = Nothing
                tu.Dispose()
            Next
        End If
    End Sub

#End Region

End Class

#Region "全記器計計算クラス"
''' <summary>
''' システム毎の計算結果
''' </summary>
''' <remarks></remarks>
Public Class TubingSystemCalcResult
    Inherits CalcResult

    ''' <summary>
    ''' The owning system. The constructor dereferences it immediately, so it must not be Nothing.
    ''' </summary>
    Private _ts As TubingSystem

    ''' <summary>霜取時の熱供給</summary>
    Protected _capaEstimationByFrostDefrost As Decimal

    ''' <summary>室外機定格能力合計</summary>
    Protected _outdoorRatedCapacityTotal(1) As Decimal

    ''' <summary>室内機定格能力合計</summary>
    Protected _indoorRatedCapacityTotal(1) As Decimal

    ''' <summary>室外機相当の冷媒配管相当長による能力余裕</summary>
    Protected _outdoorEstimationCapacityTotal(1) As Decimal

    ''' <summary>室内機相当の冷媒配管相当長による能力余裕</summary>
    Protected _indoorEstimationCapacityTotal(1) As Decimal

    ''' <summary>室外機能力余裕（室外機定格能力－（室内機定格能力＋施設能力＋霜取時熱供給）</summary>
    Protected _outdoorActualCapacityTotal(1) As Decimal

    ''' <summary>室内機能力余裕（室内機定格能力＋能力－（室外機定格能力+施設能力合計初期値）</summary>
    Protected _indoorActualCapacityTotal(1) As Decimal

    ''' <summary>能力比</summary>
    Protected _capacityRatio(1) As Decimal

    ''' <summary>GHP用能力比</summary>
    Protected _ghpCapacityRatio As Decimal

    ''' <summary>
    ''' A public two-element array, one slot per cool/heat key, with no property wrapper.
    ''' </summary>
    Public OutdoorTemporaryCapacity(1) As Decimal

#Region "コンストラクタ"

    Public Sub New(ByVal ts As TubingSystem)
        _ts = ts
        ' The coefficient is copied once, at construction, so a later change to the system's
        ' EquivalentLengthRatio does not reach an existing result.
        _lengthCoef = _ts.EquivalentLengthRatio
    End Sub

#End Region

#Region "プロパティ"

    ''' <summary>霜取時の熱供給</summary>
    Public Property CapaEstimationByFrostDefrost() As Decimal
        Get
            Return _capaEstimationByFrostDefrost
        End Get
        Set(ByVal value As Decimal)
            _capaEstimationByFrostDefrost = value
        End Set
    End Property

    ''' <summary>室外機定格能力合計</summary>
    Default Public Property OutdoorUnitRatedCacityTotal(ByVal reiDan As CoolHeatKeys) As Decimal
        Get
            Return _outdoorRatedCapacityTotal(reiDan)
        End Get
        Set(ByVal value As Decimal)
            _outdoorRatedCapacityTotal(reiDan) = value
        End Set
    End Property

    ''' <summary>室内機定格能力合計</summary>
    Public Property IndoorUnitRatedCacityTotal(ByVal reiDan As CoolHeatKeys) As Decimal
        Get
            Return _indoorRatedCapacityTotal(reiDan)
        End Get
        Set(ByVal value As Decimal)
            _indoorRatedCapacityTotal(reiDan) = value
        End Set
    End Property

    ''' <summary>室外機能力余裕</summary>
    Public Property OutdoorUnitActualCacityTotal(ByVal reiDan As CoolHeatKeys) As Decimal
        Get
            Return _outdoorActualCapacityTotal(reiDan)
        End Get
        Set(ByVal value As Decimal)
            _outdoorActualCapacityTotal(reiDan) = value
        End Set
    End Property

    ''' <summary>室内機能力余裕</summary>
    Public Property IndoorUnitActualCacityTotal(ByVal reiDan As CoolHeatKeys) As Decimal
        Get
            Return _indoorActualCapacityTotal(reiDan)
        End Get
        Set(ByVal value As Decimal)
            _indoorActualCapacityTotal(reiDan) = value
        End Set
    End Property

    ''' <summary>室外機相当冷媒配管相当長による能力余裕</summary>
    Public Property OutdoorUnitEstimationCacityTotal(ByVal reiDan As CoolHeatKeys) As Decimal
        Get
            Return _outdoorEstimationCapacityTotal(reiDan)
        End Get
        Set(ByVal value As Decimal)
            _outdoorEstimationCapacityTotal(reiDan) = value
        End Set
    End Property

    ''' <summary>室内機相当冷媒配管相当長による能力余裕</summary>
    Public Property IndoorUnitEstimationCacityTotal(ByVal reiDan As CoolHeatKeys) As Decimal
        Get
            Return _indoorEstimationCapacityTotal(reiDan)
        End Get
        Set(ByVal value As Decimal)
            _indoorEstimationCapacityTotal(reiDan) = value
        End Set
    End Property

    ''' <summary>能力比</summary>
    Public Property CapacityRatio(ByVal reiDan As CoolHeatKeys) As Decimal
        Get
            Return _capacityRatio(reiDan)
        End Get
        Set(ByVal value As Decimal)
            _capacityRatio(reiDan) = value
        End Set
    End Property

    ''' <summary>GHP能力比</summary>
    Public Property GHP_CapacityRatio As Decimal
        Get
            Return _ghpCapacityRatio
        End Get
        Set(value As Decimal)
            _ghpCapacityRatio = value
        End Set
    End Property

#End Region

End Class

#End Region

#Region "システムコレクションクラス"
''' <summary>
''' システムコレクションクラス
''' </summary>
''' <remarks></remarks>
Public Class TubingSystems
    Inherits DocumentDataCountKeyCollectionBase(Of TubingSystems, TubingSystem)

#Region "イベント定義"
    ''' <summary>
    ''' アクティブなシステムが変更となった場合に発生するイベント
    ''' </summary>
    ''' <param name="activeSystem"></param>
    ''' <remarks></remarks>
    Public Event ActiveTubingSystemChanged(ByVal activeSystem As TubingSystem)
#End Region
    Private WithEvents _activeSystem As TubingSystem = Nothing   ' アクティブシステム
    Private _isAllErrorCheckFlag As Boolean = False

#Region "コンストラクタ"
    Public Sub New(ByVal document As Document)
        MyBase.New(document)
    End Sub
#End Region

#Region "メソッド"

#Region "アイテム作成"
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New TubingSystem(Me, key, "")
    End Function
#End Region


#Region "テキスト重複時入力用のユニークなテキストを出力"
    ''' <summary>
    ''' 現在のコレクションに存在しないユニークなテキストを返します。
    ''' </summary>
    ''' <param name="prefixText">ユニークなテキストとは、この文字列の後ろに数値が付加された文字列です。</param>
    ''' <returns>現在のコレクションに存在しないユニークなテキスト。</returns>
    ''' <remarks>システムコレクションは一定の形式を保とうとします。</remarks>
    Public Overrides Function GetUniqueText(ByVal prefixText As String) As String
        Dim ret As String

        ' OverRideする場合は必ずretを作成する。
        ret = prefixText

        ' Only the exact prefix "系統" is swapped for the localized format from resource D0001F0107.
        ' Any other prefix is used as given.
        If prefixText = "系統" Then
            ret = String.Format(ResourceUtility.GetInstance().GetString("D0001F0107"),
                                ret.Replace("系統", String.Empty))
        End If

        ' 空白なら連番までつける
        If ret.Length > 0 AndAlso ret <> "Central Controls" AndAlso ret <> "Ventilators" AndAlso ret <> "ERV" Then
            ' When the text does not end in a digit, " 1" is appended with a space, so "A" becomes
            ' "A 1". An empty text and the three fixed names skip this step.
            If "0123456789".IndexOf(Right(ret, 1), 0) < 0 Then
                ret &= " 1"
            End If
        End If

        ' The loop repeats NumberIncrement until no system has the text. For example, if "A 1" and
        ' "A 2" exist, the result is "A 3". Here even the fixed names go through this loop.
        While Not (ItemOfText(ret) Is Nothing)
            ret = TextTools.NumberIncrement(ret)
        End While

        Return ret
    End Function

    ''' <summary>
    ''' 現在のコレクションに存在しないユニークなテキストを返します。
    ''' </summary>
    ''' <param name="prefixText">ユニークなテキストとは、この文字列の後ろに数値が付加された文字列です。</param>
    ''' <returns>現在のコレクションに存在しないユニークなテキスト。</returns>
    ''' <remarks>システムコレクションは一定の形式を保とうとします。</remarks>
    Public Overloads Function GetUniqueText(ByVal prefixText As String, Optional ByVal isCopy As Boolean = False, Optional ByVal isNameDup As Boolean = False) As String
        Dim ret As String

        ' OverRideする場合は必ずretを作成する。
        ret = prefixText

        If prefixText = "系統" Then
            ret = String.Format(ResourceUtility.GetInstance().GetString("D0001F0107"),
                                ret.Replace("系統", String.Empty))
        End If

        ' 空白なら連番までつける
        If ret.Length > 0 AndAlso ret <> "Central Controls" AndAlso ret <> "Ventilators" AndAlso ret <> "ERV" Then
            ' A plain request, which is not a copy, gets the digit suffix and is incremented until
            ' it is unique.
            If Not isCopy Then
                If "0123456789".IndexOf(Right(ret, 1), 0) < 0 Then
                    ret &= "1"
                End If

                While Not (ItemOfText(ret) Is Nothing)
                    ret = TextTools.NumberIncrement(ret)
                End While
            Else
                ' A copy that is not flagged as a name duplicate only gets " Copy" appended. Its
                ' result is not checked against existing names.
                If Not isNameDup Then
                    ret &= " Copy"
                Else
                    ret &= " Copy"
                    ' The text now ends in "y", so this test always passes and "2" is appended.
                    ' For example, "A" becomes "A Copy2", then "A Copy3" and so on while those
                    ' names exist.
                    If "0123456789".IndexOf(Right(ret, 1), 0) < 0 Then
                        ret &= "2"
                    End If

                    While Not (ItemOfText(ret) Is Nothing)
                        ret = TextTools.NumberIncrement(ret)
                    End While
                End If
            End If
        End If

        Return ret
    End Function
#End Region

#Region "システム名取得"
    ''' <summary>
    ''' コピーしたシステム名称を返す
    ''' </summary>
    ''' <param name="baseText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSystemCopyName(ByVal baseText As String) As String
        Dim ret As String = ""

        ' "のコピー"以降の数字部分は必ず二桁にする、100を超えた場合はその分一桁増やす
        Dim copyText As String = ResourceUtility.GetInstance().GetString("D0001F0544")
        Dim baseString As String = baseText
        Dim addString As String = ""
        Dim addStrLen As Integer = 0 ' 追加部分（数字部分）の長さ
        Dim index As Integer = baseString.IndexOf(copyText)
        ' The marker counts only after position 0, so a name that starts with the marker is
        ' treated as a new copy.
        If index > 0 Then
            ' 数字を含んだ前回次分の長さを決定（既存の物を1とみなす）
            Dim nowNo As Integer = 0
            ' Scanning from the end, the longest all-numeric suffix sets addStrLen to its digit
            ' count and nowNo to its value. The scan stops at the first suffix that IsNumeric
            ' rejects.
            For number As Integer = (baseString.Length - 1) To 0 Step -1
                If Not IsNumeric(baseString.Substring(number)) Then
                    Exit For
                End If
                Integer.TryParse(baseString.Substring(number), nowNo)
                addStrLen += 1
            Next
            ' When the next number needs one more digit, one more place is reserved. For example,
            ' 99 becomes 100 and addStrLen goes from 2 to 3.
            If nowNo > 10 Then
                Dim nextNo As Integer = nowNo + 1
                If nowNo.ToString.Length < nextNo.ToString.Length Then
                    addStrLen += 1
                End If
            End If
            ' From here on, baseString is the part before the marker, so a copy of a copy is
            ' numbered against the original base name.
            baseString = baseString.Substring(0, index)
        Else
            ' 新規コピーなら長さは二桁
            addStrLen = 2
        End If
        Dim copyIndex As Integer = 1 ' 数字部分（コピーNo）
        ' Existing copies count when their part before the marker equals baseString or when either
        ' part is a prefix of the other. So copies of "Sys" and of "SysA" share one numbering
        ' sequence.
        For Each ts As TubingSystem In Me
            index = ts.Text.IndexOf(copyText)
            If index > 0 Then
                Dim targetString As String = ts.Text.Substring(0, index)
                Dim baseStringCheck As Boolean = False
                If targetString = baseString Then
                    baseStringCheck = True
                ElseIf targetString.Length > baseString.Length Then
                    If targetString.StartsWith(baseString) Then
                        baseStringCheck = True
                    End If
                ElseIf targetString.Length < baseString.Length Then
                    If baseString.StartsWith(targetString) Then
                        baseStringCheck = True
                    End If
                End If
                If baseStringCheck Then
                    ' name base string Ok
                    Dim nowCopyIndex As Integer = 0
                    ' Same trailing-digit scan as above. A copy with no trailing digits gives 0,
                    ' which leaves copyIndex at least 1.
                    For number As Integer = (ts.Text.Length - 1) To 0 Step -1
                        addString = ts.Text.Substring(number)
                        If Not IsNumeric(addString) Then
                            Exit For
                        End If
                        Integer.TryParse(addString, nowCopyIndex)
                    Next
                    copyIndex = Math.Max(copyIndex, nowCopyIndex + 1)
                End If
            End If
        Next
        ' Numbers below 10 are zero-padded to two digits, such as "01" to "09". From 10 up, the
        ' plain digits are used and addStrLen is set to their length.
        If copyIndex < 10 Then
            addString = copyIndex.ToString("00")
        Else
            addString = copyIndex.ToString
            addStrLen = addString.Length
        End If
        ' The name is limited to 128 characters. The excess is trimmed from the base name first,
        ' as long as some of the base name remains. Otherwise the final cut at the end of the
        ' whole string applies, which can shorten the marker or the number.
        Dim over As Integer = baseString.Length + copyText.Length + addStrLen - 128
        If over > 0 AndAlso (baseString.Length - over) > 0 Then
            baseString = baseString.Substring(0, baseString.Length - over)
        End If
        ret = baseString & copyText & addString
        If ret.Length > 128 Then
            ret = ret.Substring(0, 128)
        End If
        Return ret
    End Function
#End Region

#End Region

#Region "プロパティ"

#Region "現在有効な系統"
    ''' <summary>
    ''' 現在有効な系統を取得/設定する
    ''' </summary>
    ''' <value>
    ''' 設定しようとしているシステムが、現在の有効システムと異なる場合、TubinSystems.ActiveTubingSystemChanged イベントが発生します。
    ''' </value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ActiveSystem() As TubingSystem
        Get
            Return _activeSystem
        End Get
        Set(ByVal value As TubingSystem)
            ' Assigning the current system again, compared by reference, neither changes anything
            ' nor raises the event. Any other value is stored and raised, including Nothing.
            If value Is _activeSystem Then
                Exit Property
            End If

            _activeSystem = value
            RaiseEvent ActiveTubingSystemChanged(Me._activeSystem)
        End Set
    End Property
#End Region

#End Region

#Region "エラーチェック"
    ''' <summary>
    ''' エラーチェック
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ErrorCheck()

        ' Before each system's own check, manual control or power wiring in/outs are refreshed for
        ' systems that have the separate-floor manual flags set.
        For Each ts As TubingSystem In Me
            If ts.SeparateFloorManualWiringFlag = True Then ts.Connection.RefreshControlWireInOuts()
            If ts.SeparateFloorManualPowerWiringFlag = True Then ts.Connection.RefreshPowerWireInOuts(-1, Nothing, True)
            ts.ErrorCheck(True)
        Next

        ' The indoor unit groups and the central controls are checked only after every system has
        ' run its own ErrorCheck.
        Document.IndoorUnitGroups.ErrorCheck()

        CentralControl.ErrorCheckCentralControls()

        '---全てのエラーのチェック
        For Each ts As TubingSystem In Me
            ts.ErrorCheckClass.TotalErrorCheck()
            ts.RiseErrorChange()
        Next

    End Sub
#End Region

#Region "ソート"
    ''' <summary>
    ''' ソート
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SortByOrder()

    End Sub
#End Region

#Region "システム削除"
    Public Overrides Sub Remove(ByVal item As TubingSystem)
        Dim aRemoved As Boolean = False

        ' A detail is removed from inside a For Each over Details, so the loops exit right after
        ' that removal and the whole scan restarts. The passes repeat until one removes nothing.
        ' Any print item whose Details is empty is removed as well, including one that was empty
        ' before this call.
        Do
            aRemoved = False
            For i As Integer = _document.SystemDiagramPrintItems.Count - 1 To 0 Step -1
                Dim sdpi As SystemDiaglamPrintItem = _document.SystemDiagramPrintItems.ItemAt(i)
                For Each pid As PrintItemDetail In sdpi.Details
                    If pid.TubingSystem Is item Then
                        sdpi.Details.Remove(pid)
                        aRemoved = True
                        Exit For
                    End If
                Next
                If sdpi.Details.Count = 0 Then
                    _document.SystemDiagramPrintItems.Remove(sdpi)
                End If
                If aRemoved Then Exit For
            Next
        Loop While aRemoved

        ' システム背景も削除する
        For index As Integer = _document.BackGroundCollection.Count - 1 To 0 Step -1
            Dim bgo As BackGroundObject = _document.BackGroundCollection.ItemAt(index)
            If bgo.SystemKey = item.Key AndAlso _
            bgo.ToolMode = ToolMode.TubingSystem Then
                _document.BackGroundCollection.Remove(bgo)
            End If
        Next

        ' The base removal runs last, after every dependent entry has been cleared.
        MyBase.Remove(item)
    End Sub

#End Region

#Region "システムの挿入"
    Public Overloads Function Insert(ByVal index As Integer, ByVal name As String) As TubingSystem
        ' Add builds and registers the new system. Remove, which is the override above, takes it
        ' out again, and it is then reinserted at index. This places the new system at the
        ' requested position.
        Dim ts As TubingSystem = Add(name)
        Remove(ts)
        MyBase.Insert(index, ts)
        Return ts
    End Function

    ''' <summary>
    ''' 配管システムの挿入を行う（アドホックにindex所得するため生成、インポートとは全くかんけーがない）
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="ts"></param>
    ''' <remarks></remarks>
    Public Overloads Sub Insert(ByVal index As Integer, ByVal ts As TubingSystem)
        MyBase.Insert(index, ts)
    End Sub
#End Region

#Region "システムのユニークなインデックスを取得する"
    ''' <summary>
    ''' システムのユニークなインデックスを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNextIndex() As Integer
        ' Starting from -1, an empty collection, or one holding only fixed systems, returns 0. For
        ' example, IndexOf values 0 and 3 return 4.
        Dim maxIndex As Integer = -1

        For Each ts As TubingSystem In Me
            Dim t As String = ts.Text
            '' 固定システムの処理

            If t = "Central Controls" OrElse t = "Ventilators" OrElse t = "ERV" Then
                Continue For
            End If

            maxIndex = Math.Max(ts.IndexOf, maxIndex)
        Next

        Return (maxIndex + 1)
    End Function
#End Region

#Region "固定システムを除いたシステム数を取得する"
    ''' <summary>
    ''' Counts the systems whose text is not one of the three fixed names.
    ''' </summary>
    Public Function WithoutFixedCount() As Integer
        Dim systemCount As Integer
        For Each ts As TubingSystem In Me
            '' 固定システムの処理
            Dim t As String = ts.Text
            If t = "Central Controls" OrElse t = "Ventilators" OrElse t = "ERV" Then
                Continue For
            End If
            systemCount += 1

        Next

        Return systemCount

    End Function

#End Region

#Region "ダミーシステムの削除"
    Public Sub DisposeDummySystemSave()
        ' The loop runs backward so that RemoveAt does not shift items that have not yet been
        ' visited. Each temporary system is taken out of the collection before it is disposed.
        For index As Integer = Count - 1 To 0 Step -1
            Dim ts As TubingSystem = Me.ItemAt(index)
            If ts.IsTempTubingSystem = True Then
                Me.RemoveAt(index)
                ts.Dispose()
            End If
        Next
    End Sub

    Public Sub DisposeDummySystemLoad()
        Dim allList As List(Of String) = New List(Of String)
        Dim removeList As List(Of TubingSystem) = New List(Of TubingSystem)

        '重複データの削除
        For Each ts As TubingSystem In Me
            If allList.Contains(ts.Text) Then
                'ダブリ
                removeList.Add(ts)
            Else
                allList.Add(ts.Text)
            End If
        Next

        '重複するDummy系統を解放する

        For Each ts As TubingSystem In removeList
            Me.Remove(ts)
            ts.Dispose()
        Next

    End Sub

#End Region

#Region "オブジェクトの解放"
    ''' <summary>
    ''' Every system is disposed unless the collection is already marked disposed. The systems stay
    ''' in items.
    ''' </summary>
    Public Sub DisposeItems()
        If disposed = False Then
            For Each ts As TubingSystem In items
                ts.Dispose()
            Next
        End If
    End Sub
#End Region

End Class
#End Region
