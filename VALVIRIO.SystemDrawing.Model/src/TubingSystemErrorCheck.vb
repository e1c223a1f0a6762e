' These checks examine a "Central Controls" diagram of central controllers and thumbnail groups
' for connection-limit breaches and record each breach as an entry in the tubing system's error
' list. StartErrorCheckCentralControls clears earlier entries and marks, runs a fixed sequence of
' checks, and then draws the warning. The count checks tally connections in dictionaries keyed by
' controller Key, then compare each tally with a limit from the controller's Master and report
' through outputCentralControlErrorListMessage. That reporter looks up localized text by message
' key, merges repeated errors into existing items, and flags the related tubing systems.
' _tubingSystem and _langUty must be set before any check runs.
Option Strict Off
Option Explicit On

Imports MultiLanguageUtility
Imports Belnedex.DrawingObjects

Partial Public Class TubingSystemErrorCheck


    '二行キャレット数
    Const CapaDigit As Integer = 2
    Const LengthDigit As Integer = 2
    Const TempDigit As Integer = 1
    Const KgDigit As Integer = 3
    Const Kgm3Digit As Integer = 2
    'SMMSu(AFA) 2017/7/15
    Public Const MaxOuCapacitySMMSuAFA As Integer = 48
    'SMMSu(DxKit) 2020/2/17
    Public Const MaxOuCapacitySMMSuDxKit As Integer = 60
    Public Const MaxOuCountSMMSuAFA As Integer = 2

    'SMMSinfinit 2017/10/5
    Public Const MaxOuCapa_SMMSinfinitAFA As Integer = 52


    ''' <summary>
    ''' The system being checked. Its Text decides whether the central-control checks run, and its
    ''' ErrorLists receives every reported item.
    ''' </summary>
    Private _tubingSystem As TubingSystem

    Private _results As SystemCheckList
    Private _results_SaveLimitItems As SystemCheckList

    'Ver.2.2.2.1 2018/12/28
    'IS/IS LM系統承認のために作成
    ''' <summary>IS LMシステムにおいてCGWPがループになっているかCHECKする</summary>
    Private _loopCheckerGetConnectFS As List(Of Object)
    '-------------------------------------------------------------------------------

    Private _savedValues As Dictionary(Of Integer, Decimal)

    ''' <summary>
    ''' メイン画面のグリッド
    ''' </summary>
    ''' <remarks></remarks>
    Private _mainWindowC1Grid As C1.Win.C1FlexGrid.C1FlexGrid       'C1DataGrid

    ''' <summary>
    ''' 単位設定クラス
    ''' </summary>
    ''' <remarks></remarks>
    Private _unitSet As UnitSetting

    ''' <summary>
    ''' Turns message keys such as msgHead plus a four-digit suffix into localized strings. Every
    ''' error and sub-message text in the reporter is read through it.
    ''' </summary>
    Private _langUty As ResourceUtility

    Private _sysInfoDic As Dictionary(Of SystemCheckKeys, SysInfoErrText)

    Public Sub ShowTheamoWithCeterControllMessege(ByVal referIndicate As Boolean, Optional ByVal ctrlKey As Integer = 0)

    End Sub


#Region "CentralControl"

    ''' <summary>
    ''' Check features using Central controller
    ''' </summary>
    ''' <param name="thumbnailImageGroups"></param>
    ''' <param name="centralControllerImages"></param>
    ''' <remarks></remarks>
    Public Sub StartErrorCheckCentralControls(ByVal thumbnailImageGroups As ThumbnailImageGroups, ByVal centralControllerImages As CentralControllerImages)
        ' Checks run only when the system's Text is exactly "Central Controls". For any other
        ' system, nothing is cleared, checked or drawn.
        If _tubingSystem.Text = "Central Controls" Then
            'ランプ消し
            _tubingSystem.ErrorLists.Clear()
            ' Old list entries and controller error marks are cleared first because the checks
            ' below only add entries and set IsError. Without this, errors from an earlier run
            ' would remain.
            centralControllerImages.ClearErrorMark()

            'サムネイル本数に関する情報チェック
            checkThumbnailInformation(thumbnailImageGroups, centralControllerImages)

            '室内機本数に関する情報チェック
            If centralControllerImages.Count = 0 Then
                '伝送線による接続などのエラーが検出された場合はWarningを表示する
                drawWarning()
                ' With no controller images, the count checks below have nothing to count, so they
                ' are skipped and only the warning step runs.
                Exit Sub
            End If

            'EMI接続本数チェック
            checkEmiConnectCount(thumbnailImageGroups, centralControllerImages)

            'DioI接続本数チェック
            checkDioiConnectCount(thumbnailImageGroups, centralControllerImages)

            'Touchscreen接続本数チェック
            checkTouchScreenConnectCount(thumbnailImageGroups, centralControllerImages)

            '室外機ごと、中継器ごとの接続本数チェック
            checkOuIuConnectCount(thumbnailImageGroups, centralControllerImages)

            'BMS用に制限されたIndoor Unit接続制限チェック - VER 2.36
            checkIuConnectCountByBMS(thumbnailImageGroups, centralControllerImages)

            'IFのカスケード接続
            checkRelayIfConnectCount(thumbnailImageGroups, centralControllerImages)

            '温水モジュール接続本数チェック
            checkHotWaterConnnected(thumbnailImageGroups, centralControllerImages)

            'Pinkの基板を接続する
            checkDxCoilConnectCentralController(thumbnailImageGroups, centralControllerImages)

            '共存限界チェック
            checkSpecificationCoExistence(thumbnailImageGroups, centralControllerImages)

            '両方のTU2-LINK0を使われた場合
            checkBothLinesUsing(thumbnailImageGroups, centralControllerImages)

            ' IsSameLine2Connection Check

            IsSameLine2Connection(thumbnailImageGroups, centralControllerImages)

            '伝送線による接続などのエラーが検出された場合はWarningを表示する
            drawWarning()
        End If
    End Sub

    ''' <summary>
    ''' 集中管理のエラーをエラーリストに出力する
    ''' </summary>
    ''' <param name="ErrorNumber"></param>
    ''' <param name="obj"></param>
    ''' <param name="systemKey"></param>
    ''' <param name="paramAdvice"></param>
    ''' <remarks></remarks>
    Private Sub outputCentralControlErrorListMessage(ByVal ErrorNumber As CentralControlErrorListMessage, ByVal obj As Object, ByVal systemKey As String, ByVal ParamArray paramAdvice As String())
        ' A null or empty key adds nothing, so the list overload gets an empty list and flags no
        ' tubing system.
        Dim systemKeys As New List(Of String)
        If systemKey IsNot Nothing AndAlso systemKey.Length > 0 Then
            systemKeys.Add(systemKey)
        End If
        outputCentralControlErrorListMessage(ErrorNumber, obj, systemKeys, paramAdvice)
    End Sub

    ''' <summary>
    ''' 集中管理のエラーをエラーリストに出力する
    ''' </summary>
    ''' <param name="ErrorNumber"></param>
    ''' <param name="obj"></param>
    ''' <param name="systemKeys"></param>
    ''' <param name="paramAdvice"></param>
    ''' <remarks></remarks>
    Private Sub outputCentralControlErrorListMessage(ByVal ErrorNumber As CentralControlErrorListMessage, ByVal obj As Object, ByVal systemKeys As List(Of String), ByVal ParamArray paramAdvice As String())
        ' errItem is the list entry that is found or created. Only the grouped cases set it inside
        ' the Select, and the shared add-or-merge step after End Select sets it again.
        Dim errItem As ErrorListItem = Nothing
        Dim errType As ErrorListTypeKeys = ErrorListTypeKeys.Control
        Dim lineName As String = String.Empty
        ' Shared prefix of every message key. Each case appends a four-digit suffix to it, apart
        ' from the hot-water case, which passes full keys.
        Dim msgHead As String = "D0063M"
        Dim errMessage As String = ""
        Dim subMessage As String = ""
        ' Level defaults to Critical. Individual cases lower it to Warning or Alert.
        Dim errLevel As ErrorLevelKeys = ErrorLevelKeys.Critical

        ' Most cases only choose texts and level, then fall through to the shared formatting,
        ' add-or-merge and system-flagging steps. IndoorUnitByTCCLink always leaves early, and the
        ' two line-max cases that read a controller leave early when obj is not a
        ' CentralControllerImage.
        Select Case ErrorNumber
            Case CentralControlErrorListMessage.EnergyMonitorInterface
                errMessage = _langUty.GetString(msgHead & "0000")
                subMessage = _langUty.GetString(msgHead & "0001")

            Case CentralControlErrorListMessage.DigitalIOInterface
                errMessage = _langUty.GetString(msgHead & "0002")
                subMessage = _langUty.GetString(msgHead & "0003")

            Case CentralControlErrorListMessage.OutdoorUnitByLine
                errLevel = ErrorLevelKeys.Warning
                errMessage = _langUty.GetString(msgHead & "0004")
                subMessage = _langUty.GetString(msgHead & "0005")

            Case CentralControlErrorListMessage.IndoorUnitByLine
                errLevel = ErrorLevelKeys.Warning
                lineName = String.Empty
                ' Here lineName is empty, so the line-name slot in the D0063M0006 text is filled
                ' with an empty string.
                errMessage = String.Format(_langUty.GetString(msgHead & "0006"), lineName)
                subMessage = _langUty.GetString(msgHead & "0007")

            Case CentralControlErrorListMessage.SHRM_e
                lineName = String.Empty
                ' The line name comes from the third advice parameter only. With fewer than three
                ' parameters, the slot stays empty.
                If paramAdvice.Count >= 3 Then
                    lineName = paramAdvice(2)
                End If
                errMessage = String.Format(_langUty.GetString(msgHead & "0006"), lineName)
                subMessage = _langUty.GetString(msgHead & "0007")

            Case CentralControlErrorListMessage.RelayInterface
                errMessage = _langUty.GetString(msgHead & "0008")
                subMessage = _langUty.GetString(msgHead & "0009")

            Case CentralControlErrorListMessage.SpecificationCoExistence
                errMessage = _langUty.GetString(msgHead & "0010")
                subMessage = _langUty.GetString(msgHead & "0011")

            Case CentralControlErrorListMessage.SpecificationCoExistenceRS485
                errMessage = _langUty.GetString(msgHead & "0194")
                subMessage = _langUty.GetString(msgHead & "0195")

            Case CentralControlErrorListMessage.DDC
                errMessage = _langUty.GetString(msgHead & "0015")
                subMessage = _langUty.GetString(msgHead & "0012")

            Case CentralControlErrorListMessage.CentralController_LineConnectMax
                errMessage = _langUty.GetString(msgHead & "0016")
                ' The per-line limit shown is the first advice parameter when one is given.
                ' Otherwise it is FixedDatas.CentralControllers.TotalMaxPerLine.
                If paramAdvice.Count >= 1 Then
                    subMessage = String.Format(_langUty.GetString(msgHead & "0013"), paramAdvice(0))
                Else
                    subMessage = String.Format(_langUty.GetString(msgHead & "0013"), FixedDatas.CentralControllers.TotalMaxPerLine)
                End If

            Case CentralControlErrorListMessage.ScheduleTimer_LineConnectMax
                ' The limit comes from the timer image's Master.MaxPerLine. Any other kind of obj
                ' reports nothing for this case.
                Dim timerImage As CentralControllerImage = TryCast(obj, CentralControllerImage)
                If timerImage Is Nothing Then
                    Exit Sub
                End If
                errMessage = _langUty.GetString(msgHead & "0017")
                subMessage = String.Format(_langUty.GetString(msgHead & "0014"), timerImage.Master.MaxPerLine)

            Case CentralControlErrorListMessage.CentralController_LineConnectMax_4
                ' The model number and MaxPerLine of the controller's Master fill the D0063M0268
                ' text. If obj is not a controller image, nothing is reported.
                Dim controllerImage As CentralControllerImage = TryCast(obj, CentralControllerImage)
                If controllerImage Is Nothing Then
                    Exit Sub
                End If
                errMessage = _langUty.GetString(msgHead & "0016")
                subMessage = String.Format(_langUty.GetString(msgHead & "0268"), controllerImage.Master.ModelNumber, controllerImage.Master.MaxPerLine)

            Case CentralControlErrorListMessage.HotWaterModuleConnect
                errLevel = ErrorLevelKeys.Alert
                errMessage = _langUty.GetString("D0063M0192")
                subMessage = _langUty.GetString("D0063M0193")

            Case CentralControlErrorListMessage.AnotherInterfaceConnect
                errMessage = _langUty.GetString(msgHead & "0010")
                subMessage = _langUty.GetString(msgHead & "0018")

            Case CentralControlErrorListMessage.IndoorUnitByTCCLink
                errMessage = _langUty.GetString(msgHead & "0248")
                subMessage = _langUty.GetString(msgHead & "0249")
                ' Formatting happens here because this case exits before the shared formatting
                ' step. With three parameters whose third converts to True, for example "1", "2",
                ' "True", the D0063M0384 text is added in parentheses.
                If subMessage <> String.Empty AndAlso paramAdvice.Count >= 1 Then
                    subMessage = String.Format(subMessage, paramAdvice)
                    If paramAdvice.Length > 2 AndAlso CBool(paramAdvice(2)) Then
                        subMessage = subMessage & " (" & _langUty.GetString("D0063M0384") & ")"
                    End If
                End If
                ' Only a thumbnail group can be reported in this case. For any other obj the sub
                ' exits without adding an entry.
                If Not TypeOf obj Is ThumbnailImageGroup Then
                    Exit Sub
                End If
                Dim tig As ThumbnailImageGroup = DirectCast(obj, ThumbnailImageGroup)
                ' The first thumbnail finds or creates the entry. Each later thumbnail's target is
                ' added to that same entry's RelatedObjects, so one group gives one list item.
                For Each ti As ThumbnailImage In tig.Items
                    If errItem Is Nothing Then
                        errItem = _tubingSystem.ErrorLists.FindItem(errMessage, subMessage, True)
                        Dim isNewItem As Boolean = False
                        If errItem Is Nothing Then
                            isNewItem = True
                        ElseIf errItem.SubMessage <> subMessage Then
                            isNewItem = True
                        ElseIf Not String.IsNullOrEmpty(errItem.ErrorMessage) AndAlso paramAdvice.Count > 1 Then
                            If errItem.ErrorMessage = errMessage Then
                                ' First repeat: an entry whose message still equals the base text
                                ' becomes base & "(x2)".
                                errItem.ErrorMessage = errMessage & "(x2)"
                            Else
                                Dim countText As String = ""
                                ' Digits after the base text are gathered. For example, "Base(x2)"
                                ' yields "2", so the entry becomes "Base(x3)".
                                Dim startIndex As Integer = errMessage.Length
                                Dim errorCount As Integer
                                For index As Integer = startIndex To errItem.ErrorMessage.Length - 1
                                    Dim ch As String = errItem.ErrorMessage.Substring(index, 1)
                                    If IsNumeric(ch) Then
                                        countText &= ch
                                    End If
                                Next
                                errorCount = 0
                                ' If no digits are found, TryParse fails and the message is left
                                ' unchanged.
                                If Integer.TryParse(countText, errorCount) Then
                                    errItem.ErrorMessage = errMessage & "(x" & (errorCount + 1).ToString() & ")"
                                End If
                            End If
                        End If
                        If isNewItem Then
                            errItem = _tubingSystem.ErrorLists.Add(errType, errMessage, errLevel, ti.tagetObject)
                            errItem.SubMessage = subMessage
                            ' The new entry already holds this thumbnail's target from Add, so
                            ' Continue For keeps it from being added twice.
                            Continue For
                        End If
                    End If
                    ' Reached for every later thumbnail, and also for the first one when an
                    ' existing entry was reused.
                    errItem.RelatedObjects.Add(ti.tagetObject)
                Next
                ' Leaving here skips the shared add step and the system flagging, so this case
                ' never marks a tubing system.
                Exit Sub

            Case CentralControlErrorListMessage.IndoorUnitBySystem
                errMessage = _langUty.GetString(msgHead & "0248")
                subMessage = _langUty.GetString(msgHead & "0249")
                If subMessage <> String.Empty AndAlso paramAdvice.Count >= 1 Then
                    subMessage = String.Format(subMessage, paramAdvice)
                End If
                ' obj.tagetObject is resolved at run time, which Option Strict Off permits. After
                ' this, execution continues into the shared add-or-merge step below.
                If errItem Is Nothing Then
                    errItem = _tubingSystem.ErrorLists.FindItem(errMessage, subMessage, True)
                    If errItem Is Nothing Then
                        errItem = _tubingSystem.ErrorLists.Add(errType, errMessage, errLevel, obj.tagetObject)
                        errItem.SubMessage = subMessage
                    Else
                        errItem.RelatedObjects.Add(obj.tagetObject)
                    End If
                End If

            Case CentralControlErrorListMessage.DxCoilInterfaceConnect
                errLevel = ErrorLevelKeys.Alert
                errMessage = _langUty.GetString(msgHead & "0254")
                subMessage = _langUty.GetString(msgHead & "0255")

            Case CentralControlErrorListMessage.CentralController_IllegalControllerCombination
                errLevel = ErrorLevelKeys.Warning
                errMessage = _langUty.GetString(msgHead & "0269")
                subMessage = _langUty.GetString(msgHead & "0270")

            Case CentralControlErrorListMessage.TU2CLinkError
                errLevel = ErrorLevelKeys.Critical
                errMessage = _langUty.GetString(msgHead & "0369")
                subMessage = _langUty.GetString(msgHead & "0370")
                ' Grouped like the TCC-link case: the first linked thumbnail creates or finds the
                ' entry, and later ones join its RelatedObjects. When the entry already exists and
                ' two or more parameters are given, the second parameter is appended to its
                ' message.
                If TypeOf obj Is ThumbnailImageGroup Then
                    Dim linkGroup As ThumbnailImageGroup = DirectCast(obj, ThumbnailImageGroup)
                    For Each linkImage As ThumbnailImage In linkGroup.Items
                        If errItem Is Nothing Then
                            errItem = _tubingSystem.ErrorLists.FindItem(errMessage, subMessage, True)
                            If errItem Is Nothing Then
                                errItem = _tubingSystem.ErrorLists.Add(errType, errMessage, errLevel, linkImage.tagetObject)
                                errItem.SubMessage = subMessage
                                Continue For
                            End If
                            If Not String.IsNullOrEmpty(errItem.ErrorMessage) AndAlso paramAdvice.Count >= 2 Then
                                errItem.ErrorMessage = errMessage & paramAdvice(1)
                            End If
                        End If
                        errItem.RelatedObjects.Add(linkImage.tagetObject)
                    Next
                End If

        End Select

        ' Shared formatting needs at least two parameters. For example, the EMI check passes the
        ' model number and EneMonIFs, which fill the first two format slots of the sub-message.
        If subMessage <> String.Empty AndAlso paramAdvice.Count > 1 Then
            subMessage = String.Format(subMessage, paramAdvice)
        End If

        ' A new entry is added when none has the same message pair. Otherwise obj joins the
        ' existing entry, but only if it is not already listed and has the same runtime type as
        ' the entry's RelatedObject.
        If Not _tubingSystem.ErrorLists.ContaintsItem(errMessage, subMessage) Then
            errItem = _tubingSystem.ErrorLists.Add(errType, errMessage, errLevel, obj)
            errItem.SubMessage = subMessage
        Else
            errItem = _tubingSystem.ErrorLists.FindItem(errMessage, subMessage, False)
            If Not errItem.RelatedObjects.Contains(obj) AndAlso obj.GetType() Is errItem.RelatedObject.GetType() Then
                errItem.RelatedObjects.Add(obj)
            End If
        End If

        '関連する系統にエラーを設定
        If systemKeys IsNot Nothing AndAlso systemKeys.Count > 0 AndAlso _tubingSystem IsNot Nothing AndAlso _tubingSystem.OwnerCollection IsNot Nothing Then
            For Each systemKey As String In systemKeys
                Dim systemNo As Integer = 0
                ' A numeric key selects a system by number and is never tested for text. A key
                ' containing "HE" flags the system with Text "Ventilators". A key containing "EK"
                ' flags the one with Text "ERV". Any other key is ignored.
                If Integer.TryParse(systemKey, systemNo) Then
                    If _tubingSystem.OwnerCollection.Contains(systemNo) Then
                        _tubingSystem.OwnerCollection(systemNo).ErrorCheckClass.isErrorCentralControl = True
                    End If
                ElseIf systemKey.Contains("HE") Then
                    If _tubingSystem.OwnerCollection.ItemOfText("Ventilators") IsNot Nothing Then
                        _tubingSystem.OwnerCollection.ItemOfText("Ventilators").ErrorCheckClass.isErrorCentralControl = True
                    End If
                ElseIf systemKey.Contains("EK") AndAlso _tubingSystem.OwnerCollection.ItemOfText("ERV") IsNot Nothing Then
                    _tubingSystem.OwnerCollection.ItemOfText("ERV").ErrorCheckClass.isErrorCentralControl = True
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' EMI接続本数チェック
    ''' </summary>
    ''' <param name="thumbnailImageGroups"></param>
    ''' <param name="centralControllerImages"></param>
    ''' <remarks></remarks>
    Private Sub checkEmiConnectCount(ByVal thumbnailImageGroups As ThumbnailImageGroups, ByVal centralControllerImages As CentralControllerImages)
        ' Maps a manager controller's Key to the number of master-key-110 controllers found on its
        ' row within the same thumbnail group.
        Dim results As New Dictionary(Of Integer, Integer)

        'Managerのサムネイルごとに繰り返す
        For Each tig As ThumbnailImageGroup In thumbnailImageGroups
            ' The same group is listed again in the inner loop, so a manager is matched only
            ' within the group of the controller being counted.
            Dim popcci As List(Of CentralControllerImage) = centralControllerImages.GetControllers(tig.Key)

            For Each pcci As CentralControllerImage In popcci
                ' Only controllers whose Master.Key is 110 are counted.
                If pcci.Master.Key = 110 Then
                    For Each cci As CentralControllerImage In centralControllerImages.GetControllers(tig.Key)
                        '30行追加、削除してもEMIの延長線を適切に再接続しない仕様 Ver.2.0.0.M
                        If cci.IsManager AndAlso cci.ImageShape.Pin.Y = pcci.ImageShape.Pin.Y Then
                            If Not results.ContainsKey(cci.Key) Then
                                results.Add(cci.Key, 0)
                            End If
                            results(cci.Key) += 1
                            Exit For
                        End If
                    Next
                End If
            Next
        Next

        'エラーの設定
        For Each cci As CentralControllerImage In centralControllerImages
            ' Only managers that received a count are tested. Managers with nothing attached get
            ' no dictionary entry.
            If cci.IsManager AndAlso results.ContainsKey(cci.Key) Then
                'EMI接続本数チェック
                If cci.Master.EneMonIFs > 0 AndAlso
                   cci.Master.EneMonIFs < results(cci.Key) Then
                    ' Affected system keys come from the controller's GroupKey. The model number
                    ' and limit fill the message slots.
                    outputCentralControlErrorListMessage(
                        CentralControlErrorListMessage.EnergyMonitorInterface,
                        cci,
                        CentralControl.SearchTubingSystemList(cci.GroupKey),
                        cci.Master.ModelNumber, cci.Master.EneMonIFs
                    )
                    ' Marks the image. StartErrorCheckCentralControls clears these marks at the
                    ' start of the next run.
                    cci.IsError = True
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' DioI接続本数チェック
    ''' </summary>
    ''' <param name="thumbnailImageGroups"></param>
    ''' <param name="centralControllerImages"></param>
    ''' <remarks></remarks>
    Private Sub checkDioiConnectCount(ByVal thumbnailImageGroups As ThumbnailImageGroups, ByVal centralControllerImages As CentralControllerImages)
        ' Same tally as the EMI check, but it counts controllers whose Master.Key is 109 per
        ' manager row and compares the result with DigiIOIFs.
        Dim results As New Dictionary(Of Integer, Integer)

        'Managerのサムネイルごとに繰り返す
        For Each tig As ThumbnailImageGroup In thumbnailImageGroups
            Dim popcci As List(Of CentralControllerImage) = centralControllerImages.GetControllers(tig.Key)

            For Each pcci As CentralControllerImage In popcci
                ' Only controllers whose Master.Key is 109 are counted, and each is assigned to
                ' the first manager in its group that shares its Pin.Y.
                If pcci.Master.Key = 109 Then
                    For Each cci As CentralControllerImage In centralControllerImages.GetControllers(tig.Key)
                        If cci.IsManager AndAlso cci.ImageShape.Pin.Y = pcci.ImageShape.Pin.Y Then
                            If Not results.ContainsKey(cci.Key) Then
                                results.Add(cci.Key, 0)
                            End If
                            results(cci.Key) += 1
                            Exit For
                        End If
                    Next
                End If
            Next
        Next

        'エラーの設定
        For Each cci As CentralControllerImage In centralControllerImages
            ' As in the EMI check, for example DigiIOIFs 2 with three counted controllers is
            ' reported, and a limit of 0 means the check is skipped.
            If cci.IsManager AndAlso results.ContainsKey(cci.Key) Then
                'DioI接続本数チェック
                If cci.Master.DigiIOIFs > 0 AndAlso
                   cci.Master.DigiIOIFs < results(cci.Key) Then
                    outputCentralControlErrorListMessage(
                        CentralControlErrorListMessage.DigitalIOInterface,
                        cci,
                        CentralControl.SearchTubingSystemList(cci.GroupKey),
                        cci.Master.ModelNumber, cci.Master.DigiIOIFs
                    )
                    cci.IsError = True
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Touchscreen接続本数チェック
    ''' </summary>
    ''' <param name="thumbnailImageGroups"></param>
    ''' <param name="centralControllerImages"></param>
    ''' <remarks></remarks>
    Private Sub checkTouchScreenConnectCount(ByVal thumbnailImageGroups As ThumbnailImageGroups, ByVal centralControllerImages As CentralControllerImages)
        ' Both tallies are keyed by the touch-screen or old-BACnet controller itself, not by a
        ' manager.
        Dim touchScreenChildrenCount As New Dictionary(Of Integer, Integer)
        Dim bacnetCardCount As New Dictionary(Of Integer, Integer)
        For Each cci As CentralControllerImage In centralControllerImages
            '■カウントアップ
            If cci.IsTouchScreen OrElse cci.IsOldBacNet Then
                '■カウント用変数に初期値を割り当て
                If Not touchScreenChildrenCount.ContainsKey(cci.Key) Then
                    ' Each such controller gets a zero entry even if it has no parent, so it is
                    ' still tested below, and a count of 0 never triggers an error.
                    touchScreenChildrenCount.Add(cci.Key, 0)
                End If
                If Not bacnetCardCount.ContainsKey(cci.Key) Then
                    bacnetCardCount.Add(cci.Key, 0)
                End If

                ' Count is used as a Boolean through Option Strict Off, so any nonzero count is
                ' True. Only the first parent is examined.
                If cci.ParentKeys.Count Then
                    Dim pcci As CentralControllerImage = centralControllerImages.SearchControllerKey(cci.ParentKeys(0))

                    '■子供情報を取得
                    If pcci.ChildKeys.Count Then
                        For index As Integer = 0 To pcci.ChildKeys.Count - 1
                            Dim ticci As CentralControllerImage = centralControllerImages.SearchControllerKey(pcci.ChildKeys(index))

                            ' dual setting
                            If ticci.IsInterfaceDrawHorizon Then

                                touchScreenChildrenCount(cci.Key) = centralControllerImages.Where(Function(x) x.IsTouchScreen AndAlso
                                           x.ParentKeys.Where(Function(y) y = ticci.Key).Count > 0).Count

                                bacnetCardCount(cci.Key) = centralControllerImages.Where(Function(x) x.IsOldBacNet AndAlso
                                                                        x.ParentKeys.Where(Function(y) y = ticci.Key).Count > 0).Count

                            End If

                        Next
                    End If
                End If
            End If
        Next

        ''エネルギー計測IF
        For Each keyValue As KeyValuePair(Of Integer, Integer) In touchScreenChildrenCount
            ' The controller's own Master.EneMonIFs limit is compared with its tally. For example,
            ' a limit of 1 with two touch screens under the same horizontal interface is reported.
            Dim pcci As CentralControllerImage = centralControllerImages.SearchControllerKey(keyValue.Key)
            If pcci.Master.EneMonIFs > 0 AndAlso
                pcci.Master.EneMonIFs < touchScreenChildrenCount(keyValue.Key) Then
                outputCentralControlErrorListMessage(
                    CentralControlErrorListMessage.EnergyMonitorInterface,
                    pcci,
                    CentralControl.SearchTubingSystemList(pcci.GroupKey),
                    pcci.Master.ModelNumber, pcci.Master.EneMonIFs
                )
                pcci.IsError = True
            End If
        Next

        ''デジタルIn／Out
        For Each keyValue As KeyValuePair(Of Integer, Integer) In bacnetCardCount
            ' The old-BACnet tally is compared with the same controller's DigiIOIFs limit. A limit
            ' of 0 skips the test, just as in the loop above.
            Dim pcci As CentralControllerImage = centralControllerImages.SearchControllerKey(keyValue.Key)
            If pcci.Master.DigiIOIFs > 0 AndAlso
                pcci.Master.DigiIOIFs < bacnetCardCount(keyValue.Key) Then
                outputCentralControlErrorListMessage(
                            CentralControlErrorListMessage.DigitalIOInterface,
                            pcci,
                    CentralControl.SearchTubingSystemList(pcci.GroupKey),
                    pcci.Master.ModelNumber, pcci.Master.DigiIOIFs
                )
                pcci.IsError = True
            End If
        Next

    End Sub

#End Region

End Class
