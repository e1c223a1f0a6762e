' Checks and reports the limits for piping systems that mix HWM units. Each per-series routine
' (SMMSe, SHRMe, MiniSMMS) does nothing unless the region is an HWM target and the system contains
' HWM units. It then picks a limit for the check item from the item key, the outdoor unit position
' or the outdoor capacity code, and passes the item to SetErrorList. SetErrorList marks the error
' and writes the item back into _results by its order. Other helpers decide which items to hide,
' add deduplicated messages to the system's ErrorLists, and answer yes/no questions about the
' outdoor master, the main pipe and the indoor unit types.
Option Strict On

Imports VALVIRIO.GlobalModule
Imports System.Data.OleDb
Imports VALVIRIO.SystemDrawing.Model.TubingSystem
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.MultiLanguageUtility
Imports Belnedex.ExBook.EC
Imports C1.C1Excel
Imports VALVIRIO.SystemDrawing.Model.ErrorListItem
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects.Base

Partial Public Class TubingSystemErrorCheck

#Region "HWM系統情報の非表示判定"

    ''' <summary>
    ''' HWM混在時に表示しないチェック項目かを判定する
    ''' </summary>
    ''' <param name="item">		単体チェック結果</param>
    ''' <returns>判定結果（True：非表示）</returns>
    Private Function IsHideHWMSystemInformation(item As SystemCheckList.CheckItem) As Boolean
        ' The default is False (shown). Keys not listed here, and the four keys with empty
        ' branches at the end, return shown.
        Dim hideFlg As Boolean = False

        Select Case CType(item.ItemKey, SystemCheckKeys)
            Case SystemCheckKeys.Iu間落差_H2
                ' H2 is hidden only when HWM units exist and the master outdoor unit's check table
                ' key is one of the six listed. With no master, the item is shown.
                If _tubingSystem.IsExistHWM() Then
                    Dim ouMaster As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster()
                    If ouMaster Is Nothing Then
                        Return False
                    End If
                    Dim tableKey As SysCheckTableKeys = SysCheckTableKeys.none
                    tableKey = CType(ouMaster.SystemCheckTableKey, SysCheckTableKeys)
                    Select Case tableKey
                        Case SysCheckTableKeys.SMMS_e_Standard, SysCheckTableKeys.SMMS_e_SaveRef,
                             SysCheckTableKeys.MiNi_SMMSe_8_10HP, SysCheckTableKeys.SMMS_u_Std_OverSea,
                             SysCheckTableKeys.SHRM_Advance_2pipe, SysCheckTableKeys.SMMS_u_NA
                            hideFlg = True
                    End Select
                End If

            ' The listed categories fall into an empty branch and keep the item shown. Every other
            ' system category hides both H5 upper/lower items.
            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下
                Select Case _tubingSystem.SystemDivision.SystemCategoryKey
                    Case SystemTypeKeys.SMMS_e, SystemTypeKeys.SMMS_e_SaveRefrigerant,
                         SystemTypeKeys.MiNi_SMMS_e_08_10HP, SystemTypeKeys.XCT_Mini2FAN_3ph
                    Case Else
                        hideFlg = True
                End Select

            ' The single H5 item is shown only for the listed SHRM, SMMS_u and XCT_HeatPump
            ' categories and is hidden for all others.
            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5
                Select Case _tubingSystem.SystemDivision.SystemCategoryKey
                    Case SystemTypeKeys.SHRM_e, SystemTypeKeys.SHRM_e_SaveRefrigerant,
                         SystemTypeKeys.SHRM_Advance, SystemTypeKeys.SHRM_Advance_2pipe,
                         SystemTypeKeys.XCT_HeatPump,
                         SystemTypeKeys.SMMS_u, SystemTypeKeys.SMMS_u_NA,
                         SystemTypeKeys.SMMS_u_Classic_SystemCategory, SystemTypeKeys.SHRM_u
                    Case Else
                        hideFlg = True
                End Select

            ' Both SHRM Ex-limit items are hidden whatever the system category is.
            Case SystemCheckKeys.SHRM用IU間落差_Ex制限値_OUより下1, SystemCheckKeys.SHRM用IU間落差_Ex制限値_OUより下2
                hideFlg = True

            Case SystemCheckKeys.HWM混在_HWM間落差
            Case SystemCheckKeys.ALL外調室内機間落差
            Case SystemCheckKeys.MiNi7用_液管総延実長_最大
            Case SystemCheckKeys.MiNi7用_液管総延実長_最小
        End Select

        Return hideFlg
    End Function

#End Region

#Region "エラー判定結果の設定　SetErrorList()"

    ''' <summary>
    ''' 制限値によるエラー判定を行い、単体チェック結果に反映する
    ''' </summary>
    ''' <param name="target">		[in/out]単体チェック結果</param>
    Private Sub SetErrorList(ByRef target As SystemCheckList.CheckItem)
        ' A zero limit skips judgment, so IsError keeps its earlier value. With IsLimitMinus the
        ' limit is negated and values below it fail: Limit 40 and Value -45 give -45 < -40, an
        ' error. IsGreater treats the limit as a minimum. Otherwise the limit is a maximum, so
        ' Value 41 against Limit 40 is an error.
        If target.Limit <> 0 Then
            Dim limitValue As Decimal = target.Limit
            If target.IsLimitMinus Then
                limitValue = limitValue * -1D
                target.IsError = target.Value < limitValue
            ElseIf target.IsGreater Then
                target.IsError = target.Value < limitValue
            Else
                target.IsError = target.Value > limitValue
            End If
        End If

        ' The item is written back only when _results already holds an entry at this order.
        ' Otherwise the change reaches only the caller's ByRef variable.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If
    End Sub

#End Region

#Region "エラーメッセージ作成　SetHWMErrorMessage() "

    ''' <summary>
    ''' HWM混在エラー時のメッセージ作成
    ''' </summary>
    ''' <param name="infoText">		エラー該当文字列</param>
    ''' <param name="errTypeKey">		ErrorTypeKeys</param>
    ''' <param name="errLevelKey">		ErrorLevelKeys</param>
    ''' <param name="errIu">		INDOORUNIT</param>
    ''' <param name="DesKey">		Messageのキー（説明文）</param>
    ''' <param name="AdvKey">		Messageのキー（対処法）</param>
    Private Sub SetHWMErrorMessage(infoText As String, errTypeKey As ErrorListTypeKeys, errLevelKey As ErrorLevelKeys,
                                   errIu As IndoorUnit, DesKey As String, AdvKey As String,
                                   Optional rplErrText1 As String = "", Optional rplErrText2 As String = "", Optional rplErrText3 As String = "")

        'ErrorLists:説明文 _descStr
        'ErrorLists:対処法（主に許容値を表示する）_advStr

        _descStr = _langUty.GetString(DesKey)
        ' _descStr and _advStr are class fields, so they keep the texts built here even when no
        ' list entry is added.
        Dim advMessage As String = _langUty.GetString(AdvKey)

        'advMessageが空の場合、デフォルト値を設定
        If advMessage.Length = 0 Then
            ' When the advice key has no text, a placeholder template is built from the non-empty
            ' replacements. For example, rplErrText1 and rplErrText2 given gives "$1, $2", which
            ' ReplaceErrorText then fills.
            If rplErrText1.Length <> 0 Then advMessage = "$1"
            If rplErrText2.Length <> 0 Then advMessage &= ", $2"
            If rplErrText3.Length <> 0 Then advMessage &= ", $3"
        End If
        _advStr = ReplaceErrorText(advMessage, rplErrText1.ToString, rplErrText2.ToString, rplErrText3.ToString)

        ' 既に、同じエラーがあるかをチェック（IU,型式が異なるだけの場合がある）
        Dim ExistErrorList As Integer = (From Erritem In _tubingSystem.ErrorLists
                                         Where Erritem.ErrorTypeKey = errTypeKey AndAlso
                                                Erritem.ErrorMessage = _descStr AndAlso
                                                Erritem.ErrorLevel = errLevelKey).Count


        ' An entry with the same type, description and level blocks a new one even if its indoor
        ' unit differs. Only the first indoor unit reported for a message is attached.
        If ExistErrorList = 0 Then
            'エラーリスト作成
            Dim ErrList As ErrorListItem
            ' Add returns the new entry, and the advice text is attached to it as SubMessage.
            ErrList = _tubingSystem.ErrorLists.Add(errTypeKey, _descStr, errLevelKey, errIu)
            ErrList.SubMessage = _advStr
        End If

    End Sub

#End Region

#Region "HWM落差エラー判定"

    ''' <summary>
    ''' 室内機間落差(H2)のエラー判定を実施する（HWMの場合制限値が異なるので、値をセットする目的で作成）
    ''' </summary>
    ''' <returns>判定結果</returns>
    Public Function GetHWMError_HeightDiff_CommonCaller(hmLimit As Decimal, hmHeightDifference As HWMHeightDifferences) As Boolean
        ' Each height-difference kind reads one check item from _results, and its Value is
        ' compared strictly with the caller's limit. Value 30 against limit 30 gives False. Any
        ' other enum value also returns False.
        Dim hmItem As SystemCheckList.CheckItem = New SystemCheckList.CheckItem
        Dim HMResults As Boolean = False

        ' H2　master内にチェックする項目
        Select Case hmHeightDifference
            Case HWMHeightDifferences.H2
                _results.GetItemByItemKey(CType(SystemCheckKeys.Iu間落差_H2, Integer), hmItem)
                HMResults = hmItem.Value > hmLimit

            Case HWMHeightDifferences.H4
                _results.GetItemByItemKey(CType(SystemCheckKeys.HWM混在_HWM間落差, Integer), hmItem)
                HMResults = hmItem.Value > hmLimit

            Case HWMHeightDifferences.H5
                _results.GetItemByItemKey(CType(SystemCheckKeys.HWM混在_HWM_室内機間落差H5, Integer), hmItem)
                HMResults = hmItem.Value > hmLimit
        End Select

        Return HMResults
    End Function
#End Region

#Region "配管セットの存在判定"
    ''' <summary>
    ''' 室外機マスタのセットフラグ判定
    ''' </summary>
    ''' <returns></returns>
    Private Function GetOduSetFlag() As Boolean
        ' Gives the master outdoor unit's SetFlag, or False when the system has no master.
        Dim oduSetFlg As Boolean = False
        If _tubingSystem.GetSystemOuMaster() Is Nothing Then
            Return oduSetFlg
        Else
            If _tubingSystem.GetSystemOuMaster().SetFlag Then
                oduSetFlg = True
            End If
            Return oduSetFlg
        End If

    End Function
#End Region

	''' <summary>
	''' 本管配管サイズ判定（室外機の配管テーブルキー≠主管配管テーブルキー）
	''' </summary>
	''' <returns>判定結果</returns>
	Private Function IsMainPipeSizeDown() As Boolean
		' The result is False whenever the division, main tube, master or a matching table row is
		' missing.
		Dim hmflag As Boolean = False

		If _tubingSystem.SystemDivision Is Nothing Then
			Return hmflag
		End If
		If _tubingSystem.MainTube Is Nothing Then
			Return hmflag
		End If

		Dim ouMaster = _tubingSystem.GetSystemOuMaster()
		If ouMaster Is Nothing Then
			Return hmflag
		End If

		' The division's piping table key is the fallback, and a non-zero key on the master
		' replaces it.
		Dim pipingTableKey = _tubingSystem.SystemDivision.PipingTableKey
		If Not ouMaster.PipingTableKey = 0 Then
			pipingTableKey = ouMaster.PipingTableKey
		End If

		Dim tbData = From item As FixedPipingBase In FixedDatas.Piping_Mainpipe.Values
					 Where item.PipingTableKey = pipingTableKey

		If tbData Is Nothing Then Return hmflag
		' When no main-pipe row has this table key, the result is False.
		If tbData.Count = 0 Then Return hmflag

		' The first matching row's liquid size is the reference. Any difference in the main tube's
		' liquid size gives True.
		If Not _tubingSystem.MainTube.GetPipeSize().Liquid = tbData.FirstOrDefault.Liquidsize Then
			hmflag = True
		End If

		Return hmflag

	End Function

#Region "室内機タイプの存在チェック(特定の機種だけにエラー発生させる場合に必要）"
    ''' <summary>
    ''' 指定された室内機の存在チェック
    ''' </summary>
    ''' <param name="iduType">		室内機のタイプ</param>
    ''' <returns>判定結果（True：エラー）</returns>
    Private Function IsExistIduType(iduType As GlobalModule.IndoorunitTypes) As Boolean
        ' Returns True when at least one indoor unit's master division type equals iduType. A
        ' missing system, a missing unit list or an empty unit list gives False.
        Dim rtnFlg As Boolean = False
        If _tubingSystem Is Nothing Then Return rtnFlg
        If _tubingSystem.IndoorUnits Is Nothing Then Return rtnFlg
        If _tubingSystem.IndoorUnits.Count = 0 Then Return rtnFlg

        Dim cf = From item As IndoorUnit In _tubingSystem.IndoorUnits
                 Where item.MasterDivision.TypeEnum = iduType

        If cf.Count > 0 Then
            rtnFlg = True
        End If

        Return rtnFlg
    End Function

#End Region

#Region "SMMSe&HWM混在チェック"

    ''' <summary>
    ''' サイズ異常チェック（SMMSe）を実施する
    ''' </summary>
    ''' <param name="target">		[in/out]単体チェック結果</param>
    ''' <param name="itemKey">		SystemCheckKeys</param>
    ''' <returns>判定結果</returns>
    Private Function SystemCheckByKey_SMMSe_ForHWM(ByRef target As SystemCheckList.CheckItem,
                                                   itemKey As SystemCheckKeys) As Boolean

        ' The return value tells the caller whether this routine judged the key. False means the
        ' key was not handled here, including when the region or HWM check fails.
        Dim rtnFlg As Boolean = False
        If Not IsHWMTargetRegion() Then Return rtnFlg
        'HWMの系統が存在しない場合、対象外
        If Not _tubingSystem.IsExistHWM() Then Return rtnFlg

        'エラーチェックルーチンの振り分け
        Select Case itemKey
            Case SystemCheckKeys.第一分岐後の最遠相当長Li
                rtnFlg = False
            ' H2 is judged against the limit already stored on the item.
            Case SystemCheckKeys.Iu間落差_H2
                rtnFlg = True
            Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下
                rtnFlg = True
                target.Limit = GetCMN_Limit_H2()
            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下
                rtnFlg = True
                '### P4以降制限値変更（全室外機共通 +50）###
                target.Limit = GetCMN_Limit_H5(True)
            Case SystemCheckKeys.HWM混在_HWM間落差
                rtnFlg = True
                target.Limit = GetCMN_Limit_H4(target)
            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5
                rtnFlg = True
                'CMN制限値
                Dim WhenCondi2 As Integer = CType(target.LimitItem.Limit1, Integer)
                Dim WhenCondi3 As Integer = CType(target.LimitItem.Limit2, Integer)
                ' With Limit1 50 and Limit2 40: all elevations zero gives 50 (larger), mixed gives
                ' 40 (smaller), upper gives 50 and lower gives 40. Any other position gives 0,
                ' which makes SetErrorList skip judgment.
                If IsAllElevationZero Then
                    target.Limit = Math.Max(WhenCondi2, WhenCondi3)
                Else
                    Select Case _tubingSystem.OutdoorunitPosition(False)
                        Case OuPositions.Mixed
                            target.Limit = Math.Min(WhenCondi2, WhenCondi3)
                        Case OuPositions.Upper
                            target.Limit = CType(WhenCondi2, Decimal)
                        Case OuPositions.Lower
                            target.Limit = CType(WhenCondi3, Decimal)
                        Case Else
                            target.Limit = 0
                    End Select
                End If
            ' These keys are recognized but leave rtnFlg False, so no limit is set and no judgment
            ' is made.
            Case SystemCheckKeys.ALL外調室内機間落差
            Case SystemCheckKeys.SHRM用IU間落差_Ex制限値_OUより下1,
				 SystemCheckKeys.SHRM用IU間落差_Ex制限値_OUより下2
			Case SystemCheckKeys.MiNi7用_液管総延実長_最大
			Case SystemCheckKeys.MiNi7用_液管総延実長_最小
		End Select

		' Only handled items are judged and stored back in _results.
		If rtnFlg Then
			SetErrorList(target)
		End If

		Return rtnFlg
    End Function


	''' <summary>
	''' サイズ異常チェック（SHRMe,HWM)を実施する
	''' </summary>
	''' <param name="target">		[in/out]単体チェック結果</param>
	''' <param name="itemKey">		SystemCheckKeys</param>
	''' <returns>判定結果</returns>
	Private Function SystemCheckByKey_SHRMe_ForHWM(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys) As Boolean

		Dim rtnFlg As Boolean = False
		If Not IsHWMTargetRegion() Then Return rtnFlg
		'HWMの系統が存在しない場合、対象外
		If Not _tubingSystem.IsExistHWM() Then Return rtnFlg

		'エラーチェックルーチンの振り分け
		Select Case itemKey
			Case SystemCheckKeys.第一分岐後の最遠相当長Li
				rtnFlg = False
			' All seven HWM height keys share one limit rule here. Limit1 is the upper-position
			' limit, and the lower-position limit depends on the outdoor capacity code.
			Case SystemCheckKeys.Iu間落差_H2, SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下,
				 SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下,
				 SystemCheckKeys.HWM混在_HWM間落差,
				 SystemCheckKeys.HWM混在_HWM_室内機間落差H5
				rtnFlg = True
				Dim oCapacityCode As Decimal = GetOutdoorCapacityCode()
				Dim WhenCondi2 As Integer
				Dim WhenCondi3 As Integer = 0
				WhenCondi2 = CType(target.LimitItem.Limit1, Integer)
				' With Condi2 10 and Condi3 20: code 8 picks Limit2, code 15 picks Limit3, and
				' code 25 leaves the lower limit at 0. In that last case, lower position gives 0
				' (no judgment), and mixed takes the smaller of Limit1 and 0.
				If oCapacityCode < target.LimitItem.Condi2 Then
					WhenCondi3 = CType(target.LimitItem.Limit2, Integer)
				ElseIf oCapacityCode < target.LimitItem.Condi3 Then
					WhenCondi3 = CType(target.LimitItem.Limit3, Integer)
				End If
				If IsAllElevationZero Then
					target.Limit = Math.Max(WhenCondi2, WhenCondi3)
				Else
					Select Case _tubingSystem.OutdoorunitPosition(False)
						Case OuPositions.Mixed
							target.Limit = Math.Min(WhenCondi2, WhenCondi3)
						Case OuPositions.Upper
							target.Limit = CType(WhenCondi2, Decimal)
						Case OuPositions.Lower
							target.Limit = CType(WhenCondi3, Decimal)
						Case Else
							target.Limit = 0
					End Select
				End If
			Case Else
		End Select

		' Every other key returns False without judgment.
		If rtnFlg Then
			SetErrorList(target)
		End If

		Return rtnFlg
	End Function
#End Region

#Region "miniSMMSチェック(Hwm_MiniO-H4 GetHWMError_HeightDiff_H4()でHWM混在-HWM間落差(H4) 8/10/12/14/16HPも統合)"

    ''' <summary>
    ''' サイズ異常チェック（MiniSMMS)を実施する　Ver08.06.09.1
    ''' </summary>
    ''' <param name="target">		[in/out]単体チェック結果</param>
    ''' <param name="itemKey">		SystemCheckKeys</param>
    ''' <returns>判定結果</returns>
    Private Function SystemCheckByKey_MiniSMMS_ForHWM(ByRef target As SystemCheckList.CheckItem,
                                                      itemKey As SystemCheckKeys) As Boolean

        Dim rtnFlg As Boolean = False
        If Not IsHWMTargetRegion() Then Return rtnFlg
        'HWMの系統が存在しない場合、対象外
        If Not _tubingSystem.IsExistHWM() Then Return rtnFlg

        'エラーチェックルーチンの振り分け
        Select Case itemKey
            ' The routing matches the SMMSe routine for H2, H2 upper/lower, H5 upper/lower and H4.
            ' The single H5 key and all other keys are not handled and return False.
            Case SystemCheckKeys.Iu間落差_H2
                rtnFlg = True
            Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下
                rtnFlg = True
                target.Limit = GetCMN_Limit_H2()
            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下
                rtnFlg = True
                '### P4以降制限値変更（全室外機共通 +50）###
                target.Limit = GetCMN_Limit_H5(True)
            Case SystemCheckKeys.HWM混在_HWM間落差
                rtnFlg = True
                target.Limit = GetCMN_Limit_H4(target)
        End Select

        If rtnFlg Then
            SetErrorList(target)
        End If

        Return rtnFlg
    End Function

#End Region

End Class
