' Checks central controllers against the thumbnail image groups they sit on, and records
' connection-limit errors in _tubingSystem.ErrorLists while setting IsError on the offending
' controllers. The first pass walks groups from left to right. For each group it follows the
' controllers' line settings to their target groups, and sets isErr when any controller on either
' side has an old-age master. That flag then shapes the DDC, TCC-LINK indoor-unit and per-system
' control-board checks, which run for the group and again for each target group. The second pass
' walks every group again. It buckets controllers by MaxPerLine, by AgeMergeKey and by TCC-Link
' wiring, and compares each bucket with its limit. errCount carries on across all groups, so the "
' (xN)" suffixes depend on processing order.
Imports Belnedex.CadDrawing.Interface
Imports Belnedex.CadDrawing.SDO
Imports Belnedex.DrawingObjects
Imports RPStudioModel
Imports ST.Common
Imports System.Windows.Forms
Imports VALVIRIO.SystemDrawing.Model.MultiJob.ConditionKeys

Partial Public Class TubingSystemErrorCheck

#Region "定数"
  '2015/09/08 ③配管系統に接続するTCC-LINK.ｕの上限を6から10 TCCLINK.uの互換モデル
  '2023/04/12 JPかつICとSSMかつ旧年設備の場合に発生するエラー用の接続モノ
  Private Const OldTCCLinkComMethod_JP As String = "TCC-LINK.u"
  ''' <summary>
  ''' The JP constant is used when the language resource is Japanese. This constant is used for
  ''' every other language, alongside the fixed text "BMS".
  ''' </summary>
  Private Const OldTCCLinkComMethod_FC As String = "TU2C-LINK"

#End Region

#Region "内部変数"

#End Region

#Region "制御部品・システムエラーチェック"
  ''' <summary>
  ''' 制御部品のシステムエラーチェック
  ''' </summary>
  ''' <remarks>2012/11/30 ﾃﾞｰﾀ不整合時サービスでも必要だったので新設</remarks>
  ''' <history>
  ''' 2012/11/30 最新化対象ｸﾞﾙｰﾌﾟ(カレントでないグループ)で最新化後の情報で処理
  ''' </history>
  Private Sub checkThumbnailInformation(ByVal thumbnailImageGroups As ThumbnailImageGroups,
                                        ByVal centralControllerImages As CentralControllerImages)

    ' Sorting by Rect.X makes a group that is a line target of a group to its left get skipped
    ' when the loop reaches it. OrderBy is deferred, so each later use of this query sorts again,
    ' with the same order.
    Dim sortedThumbnailImageGroups As IOrderedEnumerable(Of ThumbnailImageGroup) = thumbnailImageGroups.OrderBy(Function(row) row.Rect.X)
    '使用されているサムネイルグループのリスト
    Dim usedThumbnailImageGroups As New List(Of ThumbnailImageGroup)
    'エラー件数集計
    Dim errCount As Integer = 0

    ' A group is added to usedThumbnailImageGroups only while an earlier group is processed. A
    ' line target that lies left of its owner has therefore already had its own pass before the
    ' owner reaches it.
    For Each thumbnailImageGroup As ThumbnailImageGroup In sortedThumbnailImageGroups
      '同じサムネイルグループのオブジェクトは統合グループに合算されているため除外する
      If usedThumbnailImageGroups.Contains(thumbnailImageGroup) = True Then
        '既に使用されている場合は除外
        Continue For
      End If

      'エラー条件に該当しているか
      Dim isErr As Boolean = False

      '設置されている全てのコントローラーを取得する
      Dim controllers As List(Of CentralControllerImage) = centralControllerImages.GetControllers(thumbnailImageGroup.Key)
      'サムネイルから集約ライン設定で得られた全てのコントローラー
      Dim lineControllers As New List(Of CentralControllerImage)
      ' The group found for each controller with a line setting is kept once in
      ' groupLineThumbnails, and each of them is checked below.
      Dim groupLineThumbnail As ThumbnailImageGroup = Nothing
      Dim groupLineThumbnails As New List(Of ThumbnailImageGroup)
      'サムネイルの旧年設備が存在するか確認する
      If controllers.Any = True Then
        'サムネイル一覧に該当するコントローラーに旧年設備の場合、from iga structureUI change
        If controllers.Where(Function(tgc) tgc.Master IsNot Nothing AndAlso tgc.Master.IsOldAgeNumber).Any Then
          ' isErr is set once per group and is never reset inside the iteration. It suppresses the
          ' ControllerLimits override of def1, and it makes def1 the per-system limit further
          ' down.
          isErr = True
        End If

        '集約ライン判定
        For Each centralControl As CentralControllerImage In controllers.Where(Function(ci) ci.GroupKeyLineSetting.HasValue)
          If centralControl.GroupKeyLineSetting.HasValue Then
            groupLineThumbnail = sortedThumbnailImageGroups.Where(Function(row) row.Key = centralControl.GroupKeyLineSetting.Value).FirstOrDefault
            If groupLineThumbnail IsNot Nothing Then
              '使用されているサムネイルグループのリストへの追加
              usedThumbnailImageGroups.Add(groupLineThumbnail)
              ' Several controllers can point at the same target group. The Contains check keeps
              ' it once, so its units and systems are counted once in the line-target loops.
              If Not groupLineThumbnails.Contains(groupLineThumbnail) Then groupLineThumbnails.Add(groupLineThumbnail)
            End If
            ' lineControllers collects the controllers of every target group. They receive the DDC
            ' errors and are part of the old-age test.
            lineControllers.AddRange(centralControllerImages.GetControllers(centralControl.GroupKeyLineSetting.Value))
            '集約先のコントローラーが旧式か確認
            'from iga structureUI change
            If lineControllers.Any = True AndAlso isErr = False AndAlso _
              lineControllers.Where(Function(tgc) tgc.Master IsNot Nothing AndAlso tgc.Master.IsOldAgeNumber).Any Then
              ' The isErr = False term skips the old-age scan once the flag is already set. The
              ' flag can still turn on here when only a target group holds an old-age master.
              isErr = True
            End If
          End If
        Next
      End If

      '系統に接続している1Way/HITバルブのコントローラーが旧年設備なら
      Dim BaseSystemNumber As New List(Of String)
      ' BaseSystemNumber holds the owner group's numeric system keys and LineSystemNumber holds
      ' those of its target groups. Both are kept as distinct strings, and each list goes into its
      ' own IndoorUnitByTCCLink message.
      Dim LineSystemNumber As New List(Of String)
      For Each thumbnailImage As ThumbnailImage In thumbnailImageGroup.Items
        '取得したサムネイルが紐付いている系統を確認する
        Dim thumbnailTargetSystemNumber As Integer = 0
        ' A SystemKey that is not an integer, or that is missing from the owner collection, is
        ' skipped silently. Such a thumbnail adds no system number and no DDC error.
        If Integer.TryParse(thumbnailImage.SystemKey, thumbnailTargetSystemNumber) AndAlso
          thumbnailImageGroups.TubingSystem.OwnerCollection.Contains(thumbnailTargetSystemNumber) Then

          Dim sys As TubingSystem = thumbnailImageGroups.TubingSystem.OwnerCollection(thumbnailTargetSystemNumber)

          If BaseSystemNumber.Contains(thumbnailTargetSystemNumber.ToString) = False Then
            BaseSystemNumber.Add(thumbnailTargetSystemNumber.ToString)
          End If
          ' In its own group, a DDC system is reported only when the group itself has controllers.
          ' The error goes on the thumbnail's object, then on every own controller and every line
          ' controller, and each controller is flagged IsError.
          If sys.SystemDivision.IsDDC() = True AndAlso controllers.Any Then
            '制御部品紐付きエラー
            '旧年設備と組み合わせてセントラル制御できません。
            outputCentralControlErrorListMessage(CentralControlErrorListMessage.DDC, thumbnailImage.tagetObject, sys.Key.ToString)

            '対象がスキャン中に書き換わることがある為、対象の方を残していく
            For Each centralControl As CentralControllerImage In controllers
              outputCentralControlErrorListMessage(CentralControlErrorListMessage.DDC, centralControl, sys.Key.ToString)
              centralControl.IsError = True
            Next

            For Each centralControl As CentralControllerImage In lineControllers
              outputCentralControlErrorListMessage(CentralControlErrorListMessage.DDC, centralControl, sys.Key.ToString)
              centralControl.IsError = True
            Next

          End If
        End If
      Next

      ' This reuses the groupLineThumbnail variable from the lookup above. Its earlier value is
      ' overwritten.
      For Each groupLineThumbnail In groupLineThumbnails
        For Each groupThumbnail As ThumbnailImage In groupLineThumbnail.Items
          '取得したサムネイルが紐付いている系統を確認する
          Dim thumbnailTargetSystemNumber As Integer = 0
          If Integer.TryParse(groupThumbnail.SystemKey, thumbnailTargetSystemNumber) AndAlso
            thumbnailImageGroups.TubingSystem.OwnerCollection.Contains(thumbnailTargetSystemNumber) Then

            Dim sys As TubingSystem = thumbnailImageGroups.TubingSystem.OwnerCollection(thumbnailTargetSystemNumber)

            If LineSystemNumber.Contains(thumbnailTargetSystemNumber.ToString) = False Then
              LineSystemNumber.Add(thumbnailTargetSystemNumber.ToString)
            End If

            If sys.SystemDivision.IsDDC() = True Then

              '旧年設備(統合前 & 統合後)があれば
              If controllers.Any OrElse lineControllers.Any Then
                '制御部品紐付きエラー
                '旧年設備と組み合わせてセントラル制御できません。
                outputCentralControlErrorListMessage(CentralControlErrorListMessage.DDC, groupThumbnail.tagetObject, sys.Key.ToString)

                '対象がスキャン中に書き換わることがある為、対象の方を残していく
                For Each centralControl As CentralControllerImage In controllers
                  outputCentralControlErrorListMessage(CentralControlErrorListMessage.DDC, centralControl, sys.Key.ToString)
                  centralControl.IsError = True
                Next

                For Each centralControl As CentralControllerImage In lineControllers
                  outputCentralControlErrorListMessage(CentralControlErrorListMessage.DDC, centralControl, sys.Key.ToString)
                  centralControl.IsError = True
                Next

              End If
            End If
          End If
        Next
      Next

      ' When TubingSystemKeys is Nothing, the TCC-LINK count and the per-system control-board
      ' check are both skipped for this group.
      If thumbnailImageGroup.TubingSystemKeys IsNot Nothing Then
        '系統が紐付いているか確認する
        'GetIDUCountの回数を減らし且つサイコンパラメータ設定対応

        '取得基本値(サイコンパラメータMaxPerTCCLink)
        Dim def1 As Integer = 0
        ' def1 starts as the default value under key 134 when that entry exists and is non-zero,
        ' and as 0 otherwise. With 0, any positive tcc or sys exceeds it.
        If FixedDatas.DefaultValues.ContainsKey(134) AndAlso
          Not FixedDatas.DefaultValues(134).Value = 0 Then
          def1 = Convert.ToInt32(FixedDatas.DefaultValues(134).Value)
        End If

        Dim tcc As Integer = 0
        Dim addr As Integer = 0
        Dim an As Integer = 0
        Dim sys As Integer = 0
        ' The four counters start at zero and go ByRef to GetIDuHexCount once per system key. The
        ' values they hold afterwards drive the choices below.
        For Each tKey As String In thumbnailImageGroup.TubingSystemKeys
          GetIDuHexCount(tKey, tcc, addr, sys, an)
        Next

        Dim errState As Boolean = True
        Dim warnState As Boolean = False
        ' The first true case wins, so sys > def1 outranks isErr. Example with def1 = 25: sys = 30
        ' gives a warning and keeps def1. sys = 10 with isErr also keeps def1. sys = 10 without
        ' isErr leaves errState True.
        Select Case True
          Case sys > def1
            warnState = True
            errState = False
          Case isErr
            errState = False
        End Select

        If errState = True Then
          If FixedDatas.ControllerLimits.Any = True Then
            For Each fcl As FixedControllerLimit In FixedDatas.ControllerLimits
              ' The first entry in list order whose OldODUCount is above addr + an supplies the
              ' new def1. Example: addr = 3 and an = 2 against entries with OldODUCount 4 and then
              ' 8 picks the second entry. When no entry matches, def1 keeps its value.
              If addr + an < fcl.OldODUCount Then
                def1 = fcl.UhIDU_byLinks
                Exit For
              End If
            Next
          End If
        End If

        ' The message fires when sys went over the baseline, or when tcc goes over whichever def1
        ' survived.
        If warnState = True OrElse tcc > def1 Then
          '制御部品紐付きエラー
          '制御部品を使用する場合、紐付く室内機の数はTCC-LINKへ接続する室内機の数の上限（25台）以内にしてください。
          'セントラル制御された系統には1台までしか接続できません。 6番目以降の系統から接続してください。

          Dim countMessage As String

          If isErr = True Then
            Dim considerationCentralContollersImage As CentralControllerImage = Nothing
            '旧年設備の統合グループ関連機器がサムネイルに接続している場合、旧年設備の接続情報を元にエラーを出していく
            considerationCentralContollersImage = controllers.Where(Function(row) row.IsManager = True).OrderByDescending(Function(row) row.ImageShape.Pin.Y).FirstOrDefault
            If considerationCentralContollersImage IsNot Nothing AndAlso considerationCentralContollersImage.IsError = False _
            AndAlso considerationCentralContollersImage.Master.IsOldAgeNumber = False Then

              Dim errOutMessage As String = String.Format(_langUty.GetString("D0063M0006"), String.Empty)
              Dim errSubMessage As String = _langUty.GetString("D0063M0368")
              ' The sub-message text depends on the language resource. Japanese gets the
              ' controller's model number and the JP connection name. Every other language gets
              ' "BMS" and the other name, both with def1.
              Select Case _langUty.GetLanguageResource
                Case MultiLanguageUtility.ResourceUtility.LanguageResources.Japanese
                  errSubMessage = String.Format(errSubMessage, considerationCentralContollersImage.Master.ModelNumber, OldTCCLinkComMethod_JP, def1)
                Case Else
                  errSubMessage = String.Format(errSubMessage, "BMS", OldTCCLinkComMethod_FC, def1)
              End Select

              Dim errDataListItem As ErrorListItem = Nothing
              Dim searchErrDataListItem As ErrorListItem

              ' An existing warning with the same message and sub-message is reused, so repeated
              ' cases collect their controllers under one list item instead of adding duplicates.
              searchErrDataListItem = _tubingSystem.ErrorLists.Where(Function(row) row.ErrorMessage = errOutMessage AndAlso row.SubMessage = errSubMessage AndAlso row.ErrorLevel = ErrorLevelKeys.Warning).FirstOrDefault

              If searchErrDataListItem Is Nothing Then
                errDataListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Control, errOutMessage, ErrorLevelKeys.Warning, considerationCentralContollersImage)
                errDataListItem.SubMessage = errSubMessage
              Else
                errDataListItem = searchErrDataListItem
              End If

              ' A controller is appended only when it is not already related and its type matches
              ' the item's RelatedObject type.
              If errDataListItem.RelatedObjects.Contains(considerationCentralContollersImage) = False AndAlso _
                considerationCentralContollersImage.GetType Is errDataListItem.RelatedObject.GetType Then
                errDataListItem.RelatedObjects.Add(considerationCentralContollersImage)
              End If

              considerationCentralContollersImage.IsError = True
            End If
          End If

          ' errCount is shared by every group and every line-target group in this pass. The first
          ' error gets no suffix and the third gets " (x3)".
          errCount += 1

          countMessage = String.Empty
          If errCount > 1 Then
            countMessage = String.Format(" (x{0})", errCount)
          End If

          ' The last argument is the text "True" only for the non-warning old-age case, and
          ' "False" otherwise.
          outputCentralControlErrorListMessage(CentralControlErrorListMessage.IndoorUnitByTCCLink, thumbnailImageGroup, BaseSystemNumber, def1.ToString, countMessage, (warnState = False AndAlso isErr = True).ToString)

        End If

        ' This check runs only when ControllerLimits has entries. It compares each thumbnail's
        ' system control-board count with a per-system limit.
        If FixedDatas.ControllerLimits.Any = True Then
          For Each thumbnailImage As ThumbnailImage In thumbnailImageGroup.Items
            If thumbnailImage Is Nothing Then
              Continue For
            End If

            '取得したサムネイルが紐付いている系統を確認する
            Dim thumbnailTargetSystemNumber As Integer = 0
            If Integer.TryParse(thumbnailImage.SystemKey, thumbnailTargetSystemNumber) = False Then
              Continue For
            End If

            ' System keys are resolved through _tubingSystem here, unlike the DDC loops, which use
            ' the group collection's TubingSystem. The key of _tubingSystem itself maps to
            ' _tubingSystem.
            Dim targetSystem As TubingSystem = _tubingSystem
            '対象系統と統合ユニークは最新化対象なので対象系統を取得
            If thumbnailTargetSystemNumber <> targetSystem.Key Then
              If _tubingSystem.OwnerCollection.Contains(thumbnailTargetSystemNumber) = True Then
                '対象系統の管理配下にある場合は対象系統を取得
                targetSystem = _tubingSystem.OwnerCollection.Item(thumbnailTargetSystemNumber)
              Else
                '対象外の系統が取得された場合はスキップ
                targetSystem = Nothing
              End If
            End If

            If targetSystem Is Nothing Then
              Continue For
            End If

            Dim targetDefLimit As Integer = 0

            '取得したサムネイルに設定されている系統に接続している制御部品の数を取得
            Dim targetControlCount As Integer = targetSystem.ControlBoardCount

            ' With isErr, the per-system limit is def1 as decided above, which is the baseline in
            ' that case unless sys exceeded it.
            If isErr = True Then
              targetDefLimit = def1
            Else
              Dim checkAddress As Boolean = targetSystem.GetAddressState = False

              ' The first entry with OldODUCount 0 and a UvIDU_bySystem of -1 or more sets the
              ' per-system limit. With no such entry the limit stays 0, so any control board on
              ' the system is reported.
              Dim searchLinq = From fcl As FixedControllerLimit In FixedDatas.ControllerLimits _
                               Where fcl.OldODUCount = 0 AndAlso fcl.UvIDU_bySystem >= -1
              If searchLinq.Any Then
                'データが見つかればデータの値を取得する
                targetDefLimit = searchLinq.FirstOrDefault.UvIDU_bySystem
              End If

              ' A stored limit of -1 is replaced by 128. Example: with -1, a system with 128
              ' control boards passes and one with 129 is reported.
              If targetDefLimit = -1 Then
                targetDefLimit = 128
              End If
            End If

            ' The message is raised once per thumbnail. Two thumbnails on the same over-limit
            ' system each raise it.
            If targetControlCount > targetDefLimit Then 'cc>=6
              '系統の制御部品数が上限を超えています。
              outputCentralControlErrorListMessage(CentralControlErrorListMessage.IndoorUnitBySystem, thumbnailImage, CStr(thumbnailTargetSystemNumber), targetDefLimit.ToString)
            End If
          Next
        End If
      End If

      ' Each line-target group is measured with the same rules, but with the owner group's isErr
      ' and with LineSystemNumber.
      For Each groupLineThumbnail In groupLineThumbnails.Where(Function(row) row.TubingSystemKeys IsNot Nothing)
        '系統が紐付いているか確認する
        'GetIDUCountの回数を減らし且つサイコンパラメータ設定対応

        '取得基本値(サイコンパラメータMaxPerTCCLink)
        Dim def1 As Integer = 0
        ' Each target group recomputes def1 from the same baseline. The owner's adjusted def1 does
        ' not carry over.
        If FixedDatas.DefaultValues.ContainsKey(134) AndAlso
          Not FixedDatas.DefaultValues(134).Value = 0 Then
          def1 = Convert.ToInt32(FixedDatas.DefaultValues(134).Value)
        End If

        Dim tcc As Integer = 0
        Dim addr As Integer = 0
        Dim an As Integer = 0
        Dim sys As Integer = 0
        For Each tKey As String In groupLineThumbnail.TubingSystemKeys
          GetIDuHexCount(tKey, tcc, addr, sys, an)
        Next

        Dim errState As Boolean = True
        Dim warnState As Boolean = False
        Select Case True
          Case sys > def1
            warnState = True
            errState = False
          Case isErr
            errState = False
        End Select

        If errState = True Then
          If FixedDatas.ControllerLimits.Any = True Then
            For Each fcl As FixedControllerLimit In FixedDatas.ControllerLimits
              If addr + an < fcl.OldODUCount Then
                def1 = fcl.UhIDU_byLinks
                Exit For
              End If
            Next
          End If
        End If

        ' Unlike the owner group, a target group has no manager-controller warning. It only counts
        ' toward errCount and reports IndoorUnitByTCCLink with LineSystemNumber.
        If warnState = True OrElse tcc > def1 Then
          '制御部品紐付きエラー
          '制御部品を使用する場合、紐付く室内機の数はTCC-LINKへ接続する室内機の数の上限（25台）以内にしてください。
          'セントラル制御された系統には1台までしか接続できません。 6番目以降の系統から接続してください。

          errCount += 1

          ' errCount has already been incremented, so a target group reported right after its
          ' owner shows " (x2)".
          Dim countMessage As String = String.Empty

          If errCount > 1 Then
            countMessage = String.Format(" (x{0})", errCount)
          End If

          ' As for the owner, the last argument is "True" only when this is not a warning and the
          ' owner's isErr is set.
          outputCentralControlErrorListMessage(CentralControlErrorListMessage.IndoorUnitByTCCLink, groupLineThumbnail, LineSystemNumber, def1.ToString, countMessage, (warnState = False AndAlso isErr = True).ToString)

        End If

        If FixedDatas.ControllerLimits.Any = True Then
          For Each thumbnailImage As ThumbnailImage In groupLineThumbnail.Items
            If thumbnailImage Is Nothing Then
              Continue For
            End If

            '取得したサムネイルが紐付いている系統を確認する
            Dim thumbnailTargetSystemNumber As Integer = 0
            If Integer.TryParse(thumbnailImage.SystemKey, thumbnailTargetSystemNumber) = False Then
              Continue For
            End If

            Dim targetSystem As TubingSystem = _tubingSystem
            '対象系統と統合ユニークは最新化対象なので対象系統を取得
            If thumbnailTargetSystemNumber <> targetSystem.Key Then
              If _tubingSystem.OwnerCollection.Contains(thumbnailTargetSystemNumber) = True Then
                '対象系統の管理配下にある場合は対象系統を取得
                targetSystem = _tubingSystem.OwnerCollection.Item(thumbnailTargetSystemNumber)
              Else
                '対象外の系統が取得された場合はスキップ
                targetSystem = Nothing
              End If
            End If

            If targetSystem Is Nothing Then
              Continue For
            End If

            Dim targetDefLimit As Integer = 0

            '取得したサムネイルに設定されている系統に接続している制御部品の数を取得
            Dim targetControlCount As Integer = targetSystem.ControlBoardCount

            If isErr = True Then
              targetDefLimit = def1
            Else
              ' The branch that follows sets targetDefLimit from ControllerLimits in the same way
              ' as the owner-group loop.
              Dim checkAddress As Boolean = targetSystem.GetAddressState = False

              Dim searchLinq = From fcl As FixedControllerLimit In FixedDatas.ControllerLimits _
                               Where fcl.OldODUCount = 0 AndAlso fcl.UvIDU_bySystem >= -1
              If searchLinq.Any Then
                'データが見つかればデータの値を取得する
                targetDefLimit = searchLinq.FirstOrDefault.UvIDU_bySystem
              End If

              If targetDefLimit = -1 Then
                targetDefLimit = 128
              End If
            End If

            If targetControlCount > targetDefLimit Then 'cc>=6
              '系統の制御部品数が上限を超えています。
              outputCentralControlErrorListMessage(CentralControlErrorListMessage.IndoorUnitBySystem, thumbnailImage, CStr(thumbnailTargetSystemNumber), targetDefLimit.ToString)
            End If
          Next
        End If
      Next
    Next


    ' This pass covers every group, including the ones the first pass skipped as line targets, so
    ' their controllers are limit-checked here.
    For Each thumbnailImageGroup As ThumbnailImageGroup In sortedThumbnailImageGroups
      Dim controllers As List(Of CentralControllerImage) = New List(Of CentralControllerImage)
      '集約一覧中集中制御 無制限とする
      '該当サムネイルに設置されているコントローラーを取得
      controllers = centralControllerImages.GetControllers(thumbnailImageGroup.Key)

      '統合ではないときはサムネイルのみで上限チェック//

      '上限チェック対象コントローラー定義//
      Dim additinalControllers As List(Of CentralControllerImage) = New List(Of CentralControllerImage)
      Dim limitedControllers As Dictionary(Of Integer, List(Of CentralControllerImage)) = New Dictionary(Of Integer, List(Of CentralControllerImage))
      ' Controllers sharing a positive AgeMergeKey are grouped here, so old-age and newer models
      ' can be checked as one set.
      Dim limitedAgeMergeControllerList As Dictionary(Of Integer, List(Of CentralControllerImage)) = New Dictionary(Of Integer, List(Of CentralControllerImage))
      '上限チェック対象コントローラー定義//

      '上限チェック//
      For Each controllerInGroup As CentralControllerImage In controllers
        ' Controllers with IsScheduleTimerDrawHorizon set are left out of all three lists, and so
        ' out of every check in this pass.
        If Not controllerInGroup.IsScheduleTimerDrawHorizon Then
          '最大接続台数の制約がある場合//
          Dim limit As Integer = controllerInGroup.Master.MaxPerLine
          If limit > 0 Then
            'サイコン LimitedValue 受入判定対応
            '追加ParamType:TotalMaxPerLine
            Dim tmpParamLimit As Integer = GetCentralControllerLimitedValue(CheckParamType.TotalMaxPerLine, controllerInGroup, Nothing, False)
            ' A controller is bucketed only when the parameter value for TotalMaxPerLine differs
            ' from its master's MaxPerLine. When they are equal, it is not bucketed.
            If limit <> tmpParamLimit Then
              If Not limitedControllers.ContainsKey(limit) Then
                limitedControllers.Add(limit, New List(Of CentralControllerImage))
              End If

              limitedControllers(limit).Add(controllerInGroup)
            End If
          End If

          ' 年次
          If controllerInGroup.Master.AgeMergeKey > 0 Then
            If Not limitedAgeMergeControllerList.ContainsKey(controllerInGroup.Master.AgeMergeKey) Then
              limitedAgeMergeControllerList.Add(controllerInGroup.Master.AgeMergeKey, New List(Of CentralControllerImage))
            End If

            limitedAgeMergeControllerList(controllerInGroup.Master.AgeMergeKey).Add(controllerInGroup)
          End If

          If controllerInGroup.ParentConnectWireType = ControlWireTypeKeys.CentralControl_TccLink Then
            additinalControllers.Add(controllerInGroup)
          End If
        End If
      Next

      '現在のCheckChildSystemsではサムネイルがない状態はチェックされない
      'LocationのないTCC-LINK接続コントローラー追加
      Dim checkControllers As IEnumerable(Of CentralControllerImage) = centralControllerImages.Where(Function(row As CentralControllerImage)
                                                                                                       '今ラインにないコントローラー　 Or 同じサムネイル　And 同じタイプ
                                                                                                       Return Not controllers.Contains(row) AndAlso (thumbnailImageGroup.Contains(row) OrElse
                                                                                                                                                     (row.ParentConnectWireType = thumbnailImageGroup.DeviceKey AndAlso row.Master.Category = thumbnailImageGroup.Lineup))
                                                                                                     End Function)
      For Each controllerInGroup As CentralControllerImage In checkControllers
        If controllerInGroup.ParentConnectWireType = ControlWireTypeKeys.CentralControl_TccLink Then
          additinalControllers.Add(controllerInGroup)
        End If
      Next

      ' The total limit is read for the TCC-Link list as a whole. The flag tells whether any
      ' controllers outside the group's own list were found.
      Dim totalMax As Integer = GetCentralControllerLimitedValue(CheckParamType.TotalMaxPerLineList,
                                                                 additinalControllers, Nothing, checkControllers.Any)
      ' When the count goes over, every controller in the list is reported and flagged, not just
      ' the ones beyond the limit.
      If additinalControllers.Count > totalMax Then
        '過度に集中制御されています。
        For Each controllerInGroup As CentralControllerImage In additinalControllers
          outputCentralControlErrorListMessage(CentralControlErrorListMessage.CentralController_LineConnectMax, controllerInGroup,
                                                CentralControl.SearchTubingSystemList(controllerInGroup.GroupKey), totalMax.ToString)
          outputCentralControlErrorListSystems(thumbnailImageGroups,
                                                centralControllerImages,
                                                CentralControlErrorListMessage.CentralController_LineConnectMax, controllerInGroup, totalMax.ToString)
          controllerInGroup.IsError = True
        Next
      End If

      ' CheckOnlyTU2C receives the full collections, not the current group, and is called once per
      ' iteration.
      CheckOnlyTU2C(thumbnailImageGroups, centralControllerImages)

      For Each limitedControllerList As KeyValuePair(Of Integer, List(Of CentralControllerImage)) In limitedControllers
        ' Example: bucket key 4 holding 5 controllers reports all five. Schedule timers get the
        ' schedule-timer message and the others get the LineConnectMax_4 message.
        If limitedControllerList.Value.Count > limitedControllerList.Key Then
          For Each controllerInGroup As CentralControllerImage In limitedControllerList.Value
            If controllerInGroup.IsScheduleTimer Then
              outputCentralControlErrorListMessage(CentralControlErrorListMessage.ScheduleTimer_LineConnectMax, controllerInGroup,
                                                    CentralControl.SearchTubingSystemList(controllerInGroup.GroupKey))
              outputCentralControlErrorListSystems(thumbnailImageGroups,
                                                    centralControllerImages,
                                                    CentralControlErrorListMessage.ScheduleTimer_LineConnectMax, controllerInGroup)
              controllerInGroup.IsError = True
            Else
              outputCentralControlErrorListMessage(CentralControlErrorListMessage.CentralController_LineConnectMax_4, controllerInGroup,
                                                    CentralControl.SearchTubingSystemList(controllerInGroup.GroupKey))
              outputCentralControlErrorListSystems(thumbnailImageGroups,
                                                    centralControllerImages,
                                                    CentralControlErrorListMessage.CentralController_LineConnectMax_4, controllerInGroup)
              controllerInGroup.IsError = True
            End If
          Next
        End If
      Next

      '接続上限台数
      For Each ageMergeControllers As KeyValuePair(Of Integer, List(Of CentralControllerImage)) In limitedAgeMergeControllerList

        ' limitMaxPerLine becomes the smallest positive MaxPerLine among old-age masters in the
        ' set. limitIsOld is set by any controller whose master is not old-age.
        Dim limitMaxPerLine As Integer = 0
        Dim limitIsOld As Boolean = False
        For Each limitedControllerList As CentralControllerImage In ageMergeControllers.Value
          If Not limitedControllerList.Master.IsOldAgeNumber Then
            limitIsOld = True
          Else
            If limitedControllerList.Master.MaxPerLine > 0 Then
              If limitMaxPerLine = 0 Then
                limitMaxPerLine = limitedControllerList.Master.MaxPerLine
              ElseIf limitMaxPerLine > limitedControllerList.Master.MaxPerLine Then
                limitMaxPerLine = limitedControllerList.Master.MaxPerLine
              End If
            End If
          End If
        Next

        ' A set without an old-age master that has a positive MaxPerLine is not checked.
        If limitMaxPerLine = 0 Then
          Continue For
        End If

        ' Example: old-age limits 8 and 4 plus three newer controllers give limitMaxPerLine 4 and
        ' limitIsOld True. Five controllers exceed 4, so all five are reported.
        If limitIsOld AndAlso ageMergeControllers.Value.Count > limitMaxPerLine Then
          '集中制御定義
          Dim errOutMessage As String = _langUty.GetString("D0063M0307")
          ' The controller names are built from the merge key, with errOutMessage passed in with
          ' them.
          Dim contName As String = FixedDatas.CentralControllers.GetAgeMergeAllModelNameText(ageMergeControllers.Key, errOutMessage)
          Dim commonErrorMessage As String = _langUty.GetString("D0063M0016")
          Dim errSubMessage As String = String.Format(_langUty.GetString("D0063M0268"), contName, limitMaxPerLine)
          'END 集中制御定義
          Dim errDataListItem As ErrorListItem = Nothing
          ' A single critical item is created, with the first controller as its related object.
          ' Later controllers are appended when their type matches, and every controller in the
          ' set is flagged IsError.
          For Each limitedControllerList As CentralControllerImage In ageMergeControllers.Value
            If errDataListItem Is Nothing Then
              errDataListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Control, commonErrorMessage, ErrorLevelKeys.Critical, limitedControllerList)
              errDataListItem.SubMessage = errSubMessage
            ElseIf errDataListItem.RelatedObjects.Contains(limitedControllerList) = False AndAlso _
            limitedControllerList.GetType Is errDataListItem.RelatedObject.GetType Then
              errDataListItem.RelatedObjects.Add(limitedControllerList)
            End If
            limitedControllerList.IsError = True
          Next

        End If

      Next

    Next

  End Sub
#End Region

End Class
