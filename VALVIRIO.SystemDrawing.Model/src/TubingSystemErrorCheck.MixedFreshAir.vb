' Adds critical system errors to the tubing system's error list for two kinds of checks. Each
' error carries a localized description, a localized sub-message and the flow selector or indoor
' unit it points to. The first check applies only to three-way systems that have an outdoor
' master. In the listed SHRM categories it flags a matching single flow selector when the capacity
' code exceeds 42, then calls Errorcheck_SHRMe_FS_ForHWM. The second check limits how many mixed
' fresh-air indoor units a system holds and, when those counts pass, limits the mixed fresh-air
' ratio and records the outcome in the shared check-result list. The description and advice fields
' are shared and are overwritten by every error raised.
Imports System.Text

Partial Public Class TubingSystemErrorCheck


    Private Sub Errorcheck_SHRMe_FS()

        If _tubingSystem.is3way Then
            Dim _3wayCH As FlowSelector = Nothing

            ' Without an outdoor master nothing below runs, including the HWM check at the end.
            Dim ou = _tubingSystem.GetSystemOuMaster()
            If ou IsNot Nothing Then
                Dim cf As Decimal = ou.CapacityCode


                If _tubingSystem.SystemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.SHRM_e OrElse _tubingSystem.SystemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.SHRM_Advance_3pipe OrElse _tubingSystem.SystemDivision.SystemCategoryKey = GlobalModule.SystemTypeKeys.SHRM_Advance_2pipe Then
                    ' cf comes from the master's capacity code: a code of 42 passes without a
                    ' scan, while 43 starts the flow selector scan.
                    If _tubingSystem.OutdoorUnits.Count > 0 AndAlso cf > 42 Then

                        _3wayCH = Nothing
                        ' Exit For stops at the first qualifying selector, so this check adds at
                        ' most one error per call.
                        For Each origin In _tubingSystem.FlowSelectors
                            If origin.Master IsNot Nothing AndAlso origin.Master.IsMulti = False Then
                                If origin.Master.SeriesKey = 3 OrElse origin.Master.SeriesKey = 1 OrElse origin.Master.SeriesKey = 5 Then
                                    _3wayCH = origin
                                    Exit For
                                End If

                            End If

                        Next

                        If _3wayCH IsNot Nothing Then
                            _descStr = _langUty.GetString("D0063M0224")
                            Dim errItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, _3wayCH)

                            _advStr = _langUty.GetString("D0063M0225")
                            errItem.SubMessage = _advStr

                        End If

                    End If

                End If

                ' This call sits outside the category test, so it runs for every three-way system
                ' with an outdoor master, whatever its category.
                Errorcheck_SHRMe_FS_ForHWM()
            End If

        End If

    End Sub

    Private Sub Errorcheck_MixedFreshAir()

        ' The whole check is skipped for systems reported as all-fresh U-type, AP-type or S-MMS
        ' infinity U-type.
        If _tubingSystem.isUtypeAllFresh = False AndAlso _tubingSystem.isAPtypeAllFresh = False AndAlso _tubingSystem.isUtypeAllFresh_SMMSinfinity = False Then

            Dim MixedZeroQIDU = False

            ' MixedZeroQIDU becomes True only when every indoor unit is all-fresh-air, and an
            ' empty unit list leaves it False because Any fails. It later suppresses the ratio
            ' checks but not the count checks.
            Dim allFreshAludux = _tubingSystem.IndoorUnits.Where(Function(m) m.IsAllFreshAir)
            If allFreshAludux.Any AndAlso allFreshAludux.Count = _tubingSystem.IndoorUnits.Count Then
                MixedZeroQIDU = True
            End If

            If _tubingSystem.IsMixedFreshAirIndoorUnit Then
                Dim AllFreshMasterIU As IndoorUnit = Nothing

                ' There is no Exit For, so the last qualifying unit in list order becomes the one
                ' the errors point to. If no unit qualifies, no error is raised.
                For Each origin In _tubingSystem.IndoorUnits
                    If origin.IsAllFreshAir Then
                        AllFreshMasterIU = origin
                    Else
                        If TypeOf origin Is IndoorUnit AndAlso DirectCast(origin, IndoorUnit).IsAllFreshAir_Utype(True) Then
                            AllFreshMasterIU = origin


                        End If
                    End If
                Next
                If AllFreshMasterIU IsNot Nothing Then
                    ' The non-short-circuit Or evaluates all three properties.
                    Dim SMallowedMF4 As Boolean = (_tubingSystem.IsSMMS_u_Standard Or _tubingSystem.IsSMMS_Infinity_Standard Or _tubingSystem.IsSHRM_Advance_Standard)

                    Dim IsMF2hppm As Boolean = False
                    'For new content "P.23 MF Chart (AP, P, S, J, L, M, U-type(S-MMS　f Standard display and Fan p controlled are not applicable.)"
                    Dim mixedfreshairIUcount = _tubingSystem.MixedFreshAirIndoorUnitCount
                    ' For example, three mixed fresh-air units exceed the limit of 2 and raise an
                    ' error, with 3 and 2 substituted into the advice text.
                    Dim errCount As Integer = 2
                    If mixedfreshairIUcount > errCount Then
                        _descStr = _langUty.GetString("D0063M0066")
                        Dim errItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, AllFreshMasterIU)
                        _advStr = _langUty.GetString("D0063M0067")
                        _advStr = ReplaceErrorText(_advStr, mixedfreshairIUcount.ToString, errCount.ToString, "")
                        errItem.SubMessage = _advStr
                        IsMF2hppm = True
                    End If

                    Dim mixedfreshairIUcountUtype = _tubingSystem.MixedFreshAirIndoorUnitCount_Utype


                    ' The U-type limit is 4 for the listed standard series and 2 otherwise, so 4
                    ' units pass under the raised limit but 5 fail. Both count checks can fire,
                    ' which adds two errors.
                    Dim errCountUtype As Integer = If(SMallowedMF4, 4, 2)
                    If mixedfreshairIUcountUtype > errCountUtype Then
                        _descStr = _langUty.GetString("D0063M0066")
                        Dim errItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, AllFreshMasterIU)
                        _advStr = _langUty.GetString("D0063M0067")
                        _advStr = ReplaceErrorText(_advStr, mixedfreshairIUcountUtype.ToString, errCountUtype.ToString, "")
                        errItem.SubMessage = _advStr
                        IsMF2hppm = True
                    End If

                    ' The ratio checks run only when neither count check failed and not every unit
                    ' is all-fresh-air.
                    If IsMF2hppm = False AndAlso MixedZeroQIDU = False Then


                        Dim mfratio As Decimal = _tubingSystem.MixedFreshAirIndoorUnitRatio

                        Dim allowedMf As Integer = 30

                        ' An override with an upper limit replaces the default of 30. Without one,
                        ' a ratio of 35 raises an error while exactly 30 does not.
                        Dim limitoverride = _tubingSystem.LimitOverrides.Find(10020)

                        If limitoverride IsNot Nothing AndAlso limitoverride.UpperLimit IsNot Nothing Then allowedMf = limitoverride.UpperLimit
                        Dim Errcheck As New SystemCheckList.CheckItem
                        ' The check item gets the ratio, and the limit on failure, and is stored
                        ' back under the same key only when GetItemByItemKey returns True.
                        ' Otherwise the error is still added but the result list is left
                        ' unchanged.
                        Dim itemempty As Boolean = _results.GetItemByItemKey(10020, Errcheck)
                        If itemempty Then
                            Errcheck.Value = mfratio
                        End If

                        If mfratio > allowedMf Then
                            If itemempty Then
                                Errcheck.IsError = True : Errcheck.Limit = allowedMf
                            End If
                            _descStr = _langUty.GetString("D0063M0068")
                            Dim errItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, AllFreshMasterIU)
                            _advStr = _langUty.GetString("D0063M0069")
                            _advStr = ReplaceErrorText(_advStr, mfratio.ToString, allowedMf.ToString, "")
                            errItem.SubMessage = _advStr
                        End If
                        If itemempty Then
                            _results.Item(10020) = Errcheck
                        End If


                        ' The same ratio logic repeats for U-type units under key 10022, with its
                        ' own override and result item, so both ratio errors can be raised
                        ' together.
                        Dim mfratioUtype As Decimal = _tubingSystem.MixedFreshAirIndoorUnitRatio_Utype

                        Dim allowedMfUtye As Integer = 30

                        Dim limitoverrideUtype = _tubingSystem.LimitOverrides.Find(10022)

                        If limitoverrideUtype IsNot Nothing AndAlso limitoverrideUtype.UpperLimit IsNot Nothing Then allowedMfUtye = limitoverrideUtype.UpperLimit
                        Dim ErrcheckUtype As New SystemCheckList.CheckItem
                        Dim itememptyUtype As Boolean = _results.GetItemByItemKey(10022, ErrcheckUtype)
                        If itememptyUtype Then
                            ErrcheckUtype.Value = mfratioUtype
                        End If

                        If mfratioUtype > allowedMfUtye Then
                            If itememptyUtype Then
                                ErrcheckUtype.IsError = True : ErrcheckUtype.Limit = allowedMfUtye
                            End If
                            _descStr = _langUty.GetString("D0063M0068")
                            Dim errItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, AllFreshMasterIU)
                            _advStr = _langUty.GetString("D0063M0069")
                            _advStr = ReplaceErrorText(_advStr, mfratioUtype.ToString, allowedMfUtye.ToString, "")
                            errItem.SubMessage = _advStr
                        End If
                        If itememptyUtype Then
                            _results.Item(10022) = ErrcheckUtype
                        End If

                    End If

                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Returns False without inspecting any state.
    ''' </summary>
    Private Function TCC_Check() As Boolean
        Return False
    End Function

End Class
