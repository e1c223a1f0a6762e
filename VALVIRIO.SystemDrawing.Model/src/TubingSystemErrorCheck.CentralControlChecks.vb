' Runs the central-controller consistency checks over the thumbnail image groups (one per group
' key) and the central controller images placed for them. Each check marks offending controller
' images with IsError and reports through outputCentralControlErrorListMessage, once for the
' controller itself and, through outputCentralControlErrorListSystems, for every thumbnail image
' of the affected group. A list of group keys already reported is passed by reference from a check
' into its helper, so the system-wide messages for a group are written only once per check run.
' The two line-based checks need a tubing system whose text is "Central Controls" in the document
' of _tubingSystem. They call CentralControl.GetInstance with it before any message looks up
' systems with CentralControl.SearchTubingSystemList.
Partial Public Class TubingSystemErrorCheck

#Region "エラーチェックメソッド(check)"
    Private Function IsExistSpActKey(ts As TubingSystem, ParamArray values() As Integer) As Boolean
        ' A missing or empty key list returns False. Otherwise the result is True when at least
        ' one indoor unit has one of the given special action keys.
        If values Is Nothing Then Return False
        If values.Length = 0 Then Return False

        Dim existFlg As Boolean = False
        Dim spActKey = ts.IndoorUnits.Where(Function(n) values.Contains(n.Master.SpecialActionKey)).Count()
        If spActKey > 0 Then
            existFlg = True
        End If
        Return existFlg
    End Function
    ''' <summary>
    ''' Returns True when the combination state's required connection flags are not all set, and
    ''' False when they are. MiddleOnly needs judgMid, HighOnly needs judgHigh, and Mixed needs
    ''' both.
    ''' </summary>
    Private Function checkHotWaterConnnected_sub(hwmCombinations As GlobalModule.HWMCombinationState, judgMid As Boolean, judgHigh As Boolean) As Boolean

        Dim retBool As Boolean = True

        Select Case hwmCombinations
            Case GlobalModule.HWMCombinationState.MiddleOnly
                If judgMid Then '中接続のみ
                    retBool = False
                End If
                Exit Select
            Case GlobalModule.HWMCombinationState.HighOnly
                If judgHigh Then
                    retBool = False
                End If
                Exit Select
            ' For example, Mixed with judgMid True and judgHigh False returns True, because the
            ' high flag is missing.
            Case GlobalModule.HWMCombinationState.Mixed
                If judgMid And judgHigh Then
                    retBool = False
                End If
                Exit Select
            ' None, and any state not listed above, returns False whatever the flags are.
            Case GlobalModule.HWMCombinationState.None
                retBool = False
                Exit Select
            Case Else
                retBool = False
                Exit Select
        End Select

        Return retBool
    End Function
    ''' <summary>
    ''' DXコイルにセントラルコントローラーがつなげてあるかのチェック
    ''' </summary>
    ''' <param name="thumbnailImageGroups"></param>
    ''' <param name="centralControllerImages"></param>
    ''' <remarks></remarks>
    Private Sub checkDxCoilConnectCentralController(ByVal thumbnailImageGroups As ThumbnailImageGroups, ByVal centralControllerImages As CentralControllerImages)

        Dim fn_ret As Boolean = False, mixeDxCoilInterfaceKeys() As Integer = {}
        If fn_ret = True Then

            For Each thumbnailImageGroup As ThumbnailImageGroup In thumbnailImageGroups
                Dim tubingSystemKey As Integer = 0
                For Each thumbnailImage As ThumbnailImage In thumbnailImageGroup.Items
                    If Integer.TryParse(thumbnailImage.SystemKey, tubingSystemKey) = True AndAlso
                      thumbnailImageGroups.TubingSystem.OwnerCollection.Contains(tubingSystemKey) = True Then
                        Dim tubingSystem As TubingSystem = thumbnailImageGroups.TubingSystem.OwnerCollection(tubingSystemKey)
                        If tubingSystem.IsMixedDxCoilInterface = True OrElse tubingSystem.IsMixedTCTCDxInterFace = True Then
                            For Each centralControllerImage As CentralControllerImage In centralControllerImages.GetControllers(thumbnailImageGroup.Key)
                                If centralControllerImage.Master IsNot Nothing Then
                                    Dim mixedDx_ConnectError = False

                                    If centralControllerImage.Master.Category = GlobalModule.CategoriesEnum_CentralControl.AttachedObject AndAlso mixeDxCoilInterfaceKeys.Contains(centralControllerImage.MasterKey) Then
                                        mixedDx_ConnectError = True
                                    End If

                                    If mixedDx_ConnectError Then
                                        outputCentralControlErrorListMessage(CentralControlErrorListMessage.DxCoilInterfaceConnect, centralControllerImage, tubingSystem.Key)
                                        outputCentralControlErrorListMessage(CentralControlErrorListMessage.DxCoilInterfaceConnect, thumbnailImage.tagetObject, tubingSystem.Key)
                                        centralControllerImage.IsError = True
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' 仕様共存のチェック
    ''' </summary>
    ''' <param name="thumbnailImageGroups"></param>
    ''' <param name="centralControllerImages"></param>
    ''' <remarks></remarks>
    Private Sub checkSpecificationCoExistence(ByVal thumbnailImageGroups As ThumbnailImageGroups, ByVal centralControllerImages As CentralControllerImages)
        ' Maps each group key to the controllers placed for it. Dictionary.Add throws on a
        ' repeated key, so group keys in thumbnailImageGroups must be distinct.
        Dim targetSystems As New Dictionary(Of Integer, List(Of CentralControllerInfo))
        For Each group As ThumbnailImageGroup In thumbnailImageGroups
            targetSystems.Add(group.Key, CentralControllerInfo.CreateList(group.Key, centralControllerImages))
        Next

        Dim checkedSystemErrorList As New List(Of Integer)
        For Each key In targetSystems.Keys

            Dim targetSystemInfoList As List(Of CentralControllerInfo) = targetSystems.Item(key)
            '対象のシステムのコントローラーの数だけ、ループを回す
            For index As Integer = 0 To targetSystemInfoList.Count - 1

                ' The dictionary is keyed by master key. It serves both the interface check below
                ' and the controller-pair check that follows.
                Dim connectControllers = targetSystemInfoList(index).Controller.Master.ConnectControllers
                '1. コントローラ2がコントローラ1に接続可能かをチェック
                For Each checkInterfaceInfo As CentralControllerImage In targetSystemInfoList(index).Interfaces
                    Dim targetInterfaceKey = checkInterfaceInfo.Master.Key
                    ' An interface fails when its master key is not among the keys this controller
                    ' accepts. Each failure reports the pair and marks both images.
                    If connectControllers.ContainsKey(targetInterfaceKey) = False Then
                        setCentralControlConnectNotFound(key, targetSystemInfoList(index).Controller, checkInterfaceInfo, thumbnailImageGroups, centralControllerImages, checkedSystemErrorList)

                    End If
                Next

                '2. コントローラ1がコントローラ2に接続可能かをチェック
                If index <> targetSystemInfoList.Count - 1 Then
                    ' Each unordered pair is visited once, from the lower index only. For three
                    ' controllers the pairs are (0,1), (0,2) and (1,2), and each is tested against
                    ' the earlier controller's ConnectControllers.
                    For targetIndex As Integer = index + 1 To targetSystemInfoList.Count - 1
                        ' Entries that share an image key are not compared with each other.
                        If targetSystemInfoList(targetIndex).Controller.Key <> targetSystemInfoList(index).Controller.Key Then
                            Dim targetControllerKey = targetSystemInfoList(targetIndex).Controller.Master.Key
                            If connectControllers.ContainsKey(targetControllerKey) = False Then
                                setCentralControlConnectNotFound(key, targetSystemInfoList(index).Controller, targetSystemInfoList(targetIndex).Controller, thumbnailImageGroups, centralControllerImages, checkedSystemErrorList)
                            End If
                        End If
                    Next
                End If
            Next

        Next
    End Sub
    ''' <summary>
    ''' 仕様共存のチェックでエラー時のメッセージ出力
    ''' </summary>
    ''' <param name="checkContoller">エラー対象のコントローラーイメージ</param>
    ''' <param name="targetController">エラー対象相手のコントローラーイメージ</param>
    ''' <param name="checkedSystemErrorList">エラーチェック済みシステムのリスト</param>
    ''' <remarks></remarks>
    Private Sub setCentralControlConnectNotFound(ByVal groupKey As Integer, ByVal checkContoller As CentralControllerImage, ByVal targetController As CentralControllerImage, ByVal thumbnailImageGroups As ThumbnailImageGroups, ByVal centralControllerImages As CentralControllerImages, ByRef checkedSystemErrorList As List(Of Integer))
        ' Both sides of the failing pair are flagged, so the error shows on each controller image.
        checkContoller.IsError = True
        targetController.IsError = True

        Dim errMsg As CentralControlErrorListMessage = CentralControlErrorListMessage.SpecificationCoExistence
        Dim modelNo1 As String = checkContoller.Master.ModelNumber
        Dim modelNo2 As String = targetController.Master.ModelNumber
        ' If both masters have the same model number, the message becomes AnotherInterfaceConnect
        ' instead of SpecificationCoExistence. Both model numbers are passed as message parameters
        ' in either case.
        If modelNo1 = modelNo2 Then
            errMsg = CentralControlErrorListMessage.AnotherInterfaceConnect
        End If

        outputCentralControlErrorListMessage(errMsg, checkContoller, CentralControl.SearchTubingSystemList(groupKey), modelNo1, modelNo2)
        outputCentralControlErrorListMessage(errMsg, targetController, CentralControl.SearchTubingSystemList(groupKey), modelNo1, modelNo2)

        ' checkedSystemErrorList is shared by every call made from one
        ' checkSpecificationCoExistence run. The per-system listing for a group is written only on
        ' its first failure; later failures add only controller messages.
        If checkedSystemErrorList.Contains(groupKey) = False Then
            outputCentralControlErrorListSystems(thumbnailImageGroups, centralControllerImages, errMsg, checkContoller, modelNo1, modelNo2)
            checkedSystemErrorList.Add(groupKey)
        End If
    End Sub

    ''' <summary>
    ''' Always writes the IllegalControllerCombination message for the controller image. Entries in
    ''' groupKeys suppress only the group-wide output and the IsError flag.
    ''' </summary>
    Private Sub SetWarningMessage(thumbnailImageGroups As ThumbnailImageGroups, centralControllerImages As CentralControllerImages, cmInfo As CompliantManagerInfo, ByRef groupKeys As List(Of Integer))
        outputCentralControlErrorListMessage(CentralControlErrorListMessage.CentralController_IllegalControllerCombination, cmInfo.CCImage, CentralControl.SearchTubingSystemList(cmInfo.CCImage.GroupKey))
        ' The group-wide listing and IsError happen only the first time a group key is seen. After
        ' that, the key is in groupKeys and both are skipped.
        If groupKeys.Contains(cmInfo.CCImage.GroupKey) = False Then
            outputCentralControlErrorListSystems(thumbnailImageGroups, centralControllerImages, CentralControlErrorListMessage.CentralController_IllegalControllerCombination, cmInfo.CCImage.GroupKey)
            groupKeys.Add(cmInfo.CCImage.GroupKey)
            cmInfo.CCImage.IsError = True
        End If
    End Sub


    ' 同じ2ラインに接続しているかの確認
    Private Sub IsSameLine2Connection(thmGroupList As ThumbnailImageGroups, ccImgs As CentralControllerImages)

        Dim uniqueCcImgs As New List(Of CentralControllerImage)

        ' Without a tubing system titled "Central Controls" the check does nothing.
        Dim trySystem As TubingSystem = _tubingSystem.Document.TubingSystems.ItemOfText("Central Controls")
        If trySystem Is Nothing Then Return

        ' The return value is not kept. The call is made before SetWarningMessage uses
        ' CentralControl.SearchTubingSystemList.
        CentralControl.GetInstance(trySystem)

        Dim compMgrInfs As New List(Of CompliantManagerInfo)

        ' Sorting by Pin.X makes the leftmost image of each group key and second line the one
        ' recorded for that pair. Later images with the same key and line are ignored.
        For Each ccImg In ccImgs.OrderBy(Function(img) img.ImageShape.Pin.X)
            If compMgrInfs.Where(Function(info) info.GroupKey = ccImg.GroupKey AndAlso info.Line2 = If(ccImg.GroupKeyLineSetting.HasValue, ccImg.GroupKeyLineSetting.Value, 0)).Count = 0 Then
                Dim cmInf As New CompliantManagerInfo()
                cmInf.GroupKey = ccImg.GroupKey

                cmInf.CCImage = ccImg
                compMgrInfs.Add(cmInf)

                cmInf.Line1 = ccImg.GroupKey

                If ccImg.GroupKeyLineSetting.HasValue Then
                    cmInf.Line2 = ccImg.GroupKeyLineSetting.Value
                Else
                    cmInf.Line2 = 0
                End If
            End If
        Next
        ' Gives the distinct group keys of the recorded entries, each once.
        Dim groupKeys = (From cmInfo In compMgrInfs
                         Group By cmInfo.GroupKey Into First()).Select(Function(a) a.GroupKey)

        Dim InnerID As Integer = -1
        For Each GroupKey In groupKeys
            Dim line2id As New List(Of Integer)
            Dim compMgrsPerGroupKey = From compMgr In compMgrInfs
                                      Where compMgr.GroupKey = GroupKey

            For Each compMgrPerGroupKey In compMgrsPerGroupKey
                If Not line2id.Contains(compMgrPerGroupKey.Line2) Then
                    line2id.Add(compMgrPerGroupKey.Line2)
                End If

                ' A second distinct line is enough to mark the group, so the scan stops there.
                If line2id.Count > 1 Then
                    InnerID = GroupKey
                    Exit For
                End If
            Next
            If InnerID <> -1 Then
                Dim centmgrs As List(Of CentralControllerImage) = ccImgs.GetControllers(InnerID)

                ' Only manager images of the marked group are collected, ordered by descending
                ' Pin.Y. uniqueCcImgs keeps each image once across groups.
                Dim ccMgr = From _ccImg As CentralControllerImage In centmgrs
                            Where _ccImg.IsManager
                            Order By _ccImg.ImageShape.Pin.Y Descending
                For Each ccImag As CentralControllerImage In ccMgr
                    If Not (uniqueCcImgs.Contains(ccImag)) Then
                        uniqueCcImgs.Add(ccImag)
                    End If
                Next
            End If
        Next

        ' Expands each collected manager to every controller image that shares its group key,
        ' without duplicates, so the whole group is warned.
        Dim sameLineSysGrp As New List(Of CentralControllerImage)
        For Each uniqueCCImg In uniqueCcImgs
            For Each ccImage In ccImgs.Where(Function(ccImg) (ccImg.GroupKey = uniqueCCImg.GroupKey))
                If Not (sameLineSysGrp.Contains(ccImage)) Then sameLineSysGrp.Add(ccImage)
            Next
        Next
        ' addedList is shared across all calls. The first image of each group key gets IsError and
        ' the group-wide listing, and later images of that group get only their own message.
        Dim addedList As New List(Of Integer)
        For Each sameLineCCImg In sameLineSysGrp
            Dim compMgr As New CompliantManagerInfo
            compMgr.GroupKey = sameLineCCImg.GroupKey
            compMgr.CCImage = sameLineCCImg
            SetWarningMessage(thmGroupList, ccImgs, compMgr, addedList)
            addedList.Add(sameLineCCImg.GroupKey)
        Next


    End Sub

    ''' <summary>
    ''' Checks groups whose controllers include a one-leg manager, pairing a group's first line with
    ''' another group's second line. A pair whose target cannot bridge the lines, or whose
    ''' counterpart controllers do not accept it, is warned on both sides as an illegal combination.
    ''' </summary>
    Private Sub checkBothLinesUsing(thumbnailImageGroups As ThumbnailImageGroups, centralControllerImages As CentralControllerImages)
        Dim trySystem As TubingSystem = _tubingSystem.Document.TubingSystems.ItemOfText("Central Controls")
        If trySystem Is Nothing Then Return

        CentralControl.GetInstance(trySystem)

        Dim ccMgrs As New List(Of CompliantManagerInfo)
        ' Scanning by ascending Pin.X records the leftmost image of each group that has an
        ' IsOneLegManage controller. Line1 is the group key, and Line2 is the image's line
        ' setting, or 0 when unset.
        For Each ccImage As CentralControllerImage In centralControllerImages.OrderBy(Function(img) img.ImageShape.Pin.X)
            Dim GroupKey As Integer = ccImage.GroupKey
            Dim centmgrs As New List(Of CentralControllerImage)
            centmgrs = centralControllerImages.GetControllers(GroupKey)

            Dim ccMgr = From mgr In centmgrs
                        Where mgr.IsOneLegManage

            If ccMgr.Any() AndAlso ccMgrs.Where(Function(info) info.GroupKey = ccImage.GroupKey).Count = 0 Then
                Dim cmInf As New CompliantManagerInfo()
                cmInf.GroupKey = ccImage.GroupKey

                cmInf.CCImage = ccImage
                ccMgrs.Add(cmInf)

                cmInf.Line1 = ccImage.GroupKey

                If ccImage.GroupKeyLineSetting.HasValue Then
                    cmInf.Line2 = ccImage.GroupKeyLineSetting.Value
                Else
                    cmInf.Line2 = 0
                End If
            End If
        Next


        Dim addedList As New List(Of Integer)
        Dim addedCCMgr As New List(Of CompliantManagerInfo)
        For Each ccMgr In ccMgrs
            ' Entries already handled as counter managers of an earlier match are not used again
            ' as the outer side.
            If addedCCMgr.Contains(ccMgr) Then Continue For

            For Each targetccMgr In ccMgrs
                Dim targetCC As FixedCentralController = Nothing
                Dim be20BusConnect = False
                ' be20BusConnect is True only when the target's master lists at least one
                ' Line2onLine1ConnectKeys entry. An image without a master leaves it False.
                If targetccMgr.CCImage IsNot Nothing AndAlso targetccMgr.CCImage.Master IsNot Nothing Then
                    targetCC = targetccMgr.CCImage.Master
                    be20BusConnect = targetCC.Line2onLine1ConnectKeys.Any
                End If

                ' The target's second line points at this entry's group. For example, group 2 with
                ' line setting 1 matches group 1. The outer and inner loops include the same
                ' entry, so a group whose setting equals its own key matches itself.
                If ccMgr.Line1 = targetccMgr.Line2 Then
                    If be20BusConnect AndAlso targetCC IsNot Nothing Then

                        Dim mgrCounterFlg = False
                        ' Counter managers are all entries whose second line is this group, so the
                        ' target itself is always among them.
                        Dim counterMgrs = ccMgrs.Where(Function(c) c.Line2 = ccMgr.Line1)
                        If counterMgrs.Any Then
                            addedCCMgr.AddRange(counterMgrs)
                            For Each counterMgr In counterMgrs
                                Dim counterCC As FixedCentralController = counterMgr.CCImage.Master
                                If counterCC IsNot Nothing Then
                                    ' A central controller fails when it does not accept the
                                    ' target's master key. An open network controller fails when
                                    ' the target's Line2onLine1ConnectKeys does not list it.
                                    Select Case counterCC.Category
                                        Case GlobalModule.CategoriesEnum_CentralControl.CentralControllers
                                            mgrCounterFlg = (counterCC.ConnectControllers.ContainsKey(targetCC.Key) = False)
                                        Case GlobalModule.CategoriesEnum_CentralControl.OpenNetworkControllers
                                            mgrCounterFlg = (targetCC.Line2onLine1ConnectKeys.Contains(counterCC.Key) = False)
                                        ' An attached object leaves the flag as the previous
                                        ' counter manager set it.
                                        Case GlobalModule.CategoriesEnum_CentralControl.AttachedObject
                                    End Select
                                End If
                                ' The first failing counter manager decides the result, and the
                                ' remaining ones are not checked.
                                If mgrCounterFlg Then Exit For
                            Next

                            ' On failure, every counter manager and the target are warned and
                            ' flagged.
                            If mgrCounterFlg Then
                                For Each Mgr In counterMgrs
                                    SetWarningMessage(thumbnailImageGroups, centralControllerImages, Mgr, addedList)
                                    Mgr.CCImage.IsError = True

                                Next

                                SetWarningMessage(thumbnailImageGroups, centralControllerImages, targetccMgr, addedList)
                                targetccMgr.CCImage.IsError = True
                            End If
                        End If
                    Else
                        ' When the target has no line-2-on-line-1 keys or no master, both groups
                        ' of the matching pair are warned and flagged.
                        SetWarningMessage(thumbnailImageGroups, centralControllerImages, ccMgr, addedList)
                        ccMgr.CCImage.IsError = True

                        SetWarningMessage(thumbnailImageGroups, centralControllerImages, targetccMgr, addedList)
                        targetccMgr.CCImage.IsError = True
                    End If
                End If
            Next
        Next
    End Sub
    Private Sub CheckOnlyTU2C(thGrps As ThumbnailImageGroups, ctrlImgs As CentralControllerImages)
        Dim IErrFlag As Integer = 0
        IErrFlag = 9
    End Sub

#End Region
#Region "エラーメッセージの出力(output)"

    ''' <summary>
    ''' 各警告を出力するメソッド
    ''' </summary>
    ''' <param name="thumbnailImageGroups">サムネイル画像グループのリスト</param>
    ''' <param name="centralControllerImages">セントラルコントローラー画像のリスト</param>
    ''' <param name="ErrorNumber">出力するエラー番号</param>
    ''' <param name="item">エラー対象のコントローラーイメージ</param>
    ''' <remarks></remarks>
    Private Sub outputCentralControlErrorListSystems(ByVal thumbnailImageGroups As ThumbnailImageGroups, ByVal centralControllerImages As CentralControllerImages, ByVal ErrorNumber As CentralControlErrorListMessage, ByVal item As CentralControllerImage, ParamArray paramAdvice() As String)
        ' Finds the thumbnail group by the controller image's own group key. It writes the message
        ' for each thumbnail image in that group, passing the advice parameters through.
        Dim targetThumbnailImageGroup As ThumbnailImageGroup = thumbnailImageGroups(item.GroupKey)
        For Each thumbnailImage In targetThumbnailImageGroup.Items
            outputCentralControlErrorListMessage(ErrorNumber, thumbnailImage.tagetObject, thumbnailImage.SystemKey, paramAdvice)
        Next

    End Sub
    ''' <summary>
    ''' Same output as the overload above, but the thumbnail group is chosen by the given key rather
    ''' than by a controller image.
    ''' </summary>
    Private Sub outputCentralControlErrorListSystems(ByVal thumbnailImageGroups As ThumbnailImageGroups, ByVal centralControllerImages As CentralControllerImages, ByVal ErrorNumber As CentralControlErrorListMessage, ByVal groupKey As Integer, ParamArray paramAdvice() As String)
        Dim targetThumbnailImageGroup As ThumbnailImageGroup = thumbnailImageGroups(groupKey)
        For Each thumbnailImage In targetThumbnailImageGroup.Items
            outputCentralControlErrorListMessage(ErrorNumber, thumbnailImage.tagetObject, thumbnailImage.SystemKey, paramAdvice)
        Next

    End Sub

    ''' <summary>
    ''' Writes the message for this single thumbnail image only, using its target object and system
    ''' key.
    ''' </summary>
    Private Sub outputCentralControlErrorListSystems(ByVal thumbnailImage As ThumbnailImage, ByVal centralControllerImages As CentralControllerImages, ByVal ErrorNumber As CentralControlErrorListMessage, ByVal groupKey As Integer, ParamArray paramAdvice() As String)
        outputCentralControlErrorListMessage(ErrorNumber, thumbnailImage.tagetObject, thumbnailImage.SystemKey, paramAdvice)
    End Sub


#End Region
End Class
