Imports ObsaTo

Namespace WelroDex.StaffUtilsv2_0._StaffListItem
''' <summary>
''' Helper methods that are not appropriate to include on the object itself (because not all implementations
''' need these methods and they are specific to BridaTo)
''' </summary>
''' <remarks></remarks>
Public Module modAPIStaffListItem

    ''' <summary>
    ''' Whether staff member has been terminated
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsTerminated(ByVal StaffListItem As ObsaTo.Core.StaffListItem) As Boolean
        ' Termination counts only when the date is strictly before today, by the local clock.
        ' Staff whose termination date is today still count as active, and an unset date means
        ' never terminated.
        If StaffListItem.TerminationDate.Set Then
            Return (StaffListItem.TerminationDate.Value.Date < Now.Date)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Time parts are ignored, and a termination on BeforeDate itself is not before it. An unset
    ''' termination date gives False.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function WasTerminatedBefore(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal BeforeDate As Date) As Boolean
        If StaffListItem.TerminationDate.Set Then
            Return (StaffListItem.TerminationDate.Value.Date < BeforeDate.Date)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True if passed date is before start date (regardless of whether terminated- for that use IsAboutToStart
    ''' </summary>
    ''' <param name="StaffListItem"></param>
    ''' <param name="AfterDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function WillStartAfter(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal AfterDate As Date) As Boolean

        ' The start must be strictly later, so a start on AfterDate gives False. An unset start
        ' date also gives False.
        If StaffListItem.StartDate.Set Then
            Return (StaffListItem.StartDate.Value.Date > AfterDate.Date)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' If user is on the timesheet
    ''' </summary>
    ''' <param name="ForReportOnly"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ShowOnTimesheet(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal ForReportOnly As Boolean) As Boolean
        ' Hidden staff appear only in report mode, and then only when they are not also hidden on
        ' reports.
        If StaffListItem.HideOnTimesheet Then
            If ForReportOnly Then
                Return (Not StaffListItem.HideOnReports)
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Gets the hourly normal rate, which is the higher of either the central rate or the local rate. If current user is not an admin user, value depends on settings on this
    ''' user. Optionally outputs the name of the mapping field where the calculated hourly rate was obtained (either BaseHourlyRate or the name of the paylevel)
    ''' </summary>
    ''' <param name="StaffListItem"></param>
    ''' <param name="AtDate"></param>
    ''' <param name="SitePayLevels"></param>
    ''' <param name="SiteGarviDex"></param>
    ''' <param name="SitePayLevelAutoAdjust"></param>
    ''' <param name="outMapping"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetBaseHourlyRate(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal AtDate As Date, ByVal SitePayLevels As clPayLevels, ByVal SiteGarviDex As clGarviDexSettings, ByVal SitePayLevelAutoAdjust As clQualifications, Optional ByVal RegardlessIfNonAdmin As Boolean = False, Optional ByRef outMapping As String = "") As Single
        ' blnExact starts True so that when no pay level entry matches, the staff member's own
        ' rate is returned rather than 0. In that case outMapping is also left as the caller
        ' passed it.
        Dim blnExact As Boolean = True
        Dim sngRate As Single
        Dim sPayGroupBatch As String
        Dim iPayGroupIndex As Integer
        Dim sMainSiteForPGBatch As String
        Dim iMainSiteIndex As Integer

        sngRate = 0
        sPayGroupBatch = ""

        ' This overload reads the batch whatever UsePayGroupBatches says. The batch stays empty
        ' when the staff member has no sites, or when the first site is blank or not found.
        If StaffListItem.Sites IsNot Nothing Then
            If StaffListItem.Sites.Count > 0 Then
                If StaffListItem.Sites(0) <> "" Then
                    iMainSiteIndex = SiteGarviDex.Sites.IndexOf(StaffListItem.Sites(0))
                    If iMainSiteIndex <> -1 Then
                        ' Sites(0) is taken as the staff member's main site. If that site names a
                        ' separate payroll main site, the named site's PayGroupBatch is used. The
                        ' redirect is followed once only, and if the named site is not in the
                        ' settings the batch stays empty.
                        If (SiteGarviDex.Sites(iMainSiteIndex).SeparatePayrollForMainSite <> "") Then
                            'Use tghe paygroup batch for the main site
                            sMainSiteForPGBatch = SiteGarviDex.Sites(iMainSiteIndex).SeparatePayrollForMainSite
                            iMainSiteIndex = SiteGarviDex.Sites.IndexOf(sMainSiteForPGBatch)
                            If iMainSiteIndex <> -1 Then
                                sPayGroupBatch = SiteGarviDex.Sites(iMainSiteIndex).PayGroupBatch
                            End If
                        Else
                            'Use the paygroup batch for this site
                            sPayGroupBatch = SiteGarviDex.Sites(iMainSiteIndex).PayGroupBatch
                        End If
                    End If
                End If
            End If
        End If

        ' The pay level is first run through any automatic adjustment. The index lookup then uses
        ' that level with the pay group and batch.
        iPayGroupIndex = SitePayLevels.IndexOf(_comodMain.GetPayLevel(StaffListItem.PayLevelAdjust, StaffListItem.PayLevelAdjustDate, SitePayLevelAutoAdjust, StaffListItem.PayLevel), StaffListItem.PayGroup, sPayGroupBatch)

        If iPayGroupIndex <> -1 Then
            sngRate = SitePayLevels(iPayGroupIndex).GetHourlyRate(GetAge(StaffListItem, AtDate), "", False, blnExact, outMapping)
        End If

        ' OrElse skips the permission check when RegardlessIfNonAdmin is True. For other users the
        ' only difference is that staff hidden from non-admin users get a rate of 0.
        If RegardlessIfNonAdmin OrElse (_comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS)) Then
            'Take as normal
            If blnExact Then
                Return StaffListItem.BaseHourlyRate
            Else
                Return sngRate
            End If
        Else
            'Return the value we are to use
            If StaffListItem.HideFromNonAdminUsers Then
                Return 0
            ElseIf blnExact Then
                Return StaffListItem.BaseHourlyRate
            Else
                Return sngRate
            End If
        End If

    End Function

    ''' <summary>
    ''' Same result rules as the clPayLevels overload, but rates come from PayDetails keys with
    ''' group and batch fallbacks.
    ''' </summary>
    Public Function GetBaseHourlyRate(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal AtDate As Date, ByVal SitePayDetails As ObsaTo.Core.PayDetails, ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings, Optional ByVal RegardlessIfNonAdmin As Boolean = False, Optional ByRef outMapping As String = "") As Single
        Dim blnExact As Boolean = True
        Dim sngRate As Single
        Dim sPayGroupBatch As String
        Dim objSpecificKey As ObsaTo.Core.PayLevelItemKey
        Dim objCommonGroupKey As ObsaTo.Core.PayLevelItemKey
        Dim objCommonGroupAndBatch As ObsaTo.Core.PayLevelItemKey
        Dim sMainSiteForPGBatch As String
        Dim iMainSiteIndex As Integer

        sngRate = 0
        sPayGroupBatch = ""

        ' Batches are only looked up when the settings turn them on. Otherwise every key below is
        ' built with an empty batch.
        If SiteGarviDex.UsePayGroupBatches Then
            If StaffListItem.Sites IsNot Nothing Then
                If StaffListItem.Sites.Count > 0 Then
                    If StaffListItem.Sites(0) <> "" Then
                        iMainSiteIndex = WelroDex.GarviDexSettingsUtilsv2_0._GarviDexSites.modAPIGarviDexSites.IndexOf(SiteGarviDex.Sites, CStr(StaffListItem.Sites(0)))
                        If iMainSiteIndex <> -1 Then
                            If (SiteGarviDex.Sites(iMainSiteIndex).SeparatePayrollForMainSite <> "") Then
                                'Use tghe paygroup batch for the main site
                                sMainSiteForPGBatch = SiteGarviDex.Sites(iMainSiteIndex).SeparatePayrollForMainSite
                                iMainSiteIndex = WelroDex.GarviDexSettingsUtilsv2_0._GarviDexSites.modAPIGarviDexSites.IndexOf(SiteGarviDex.Sites, sMainSiteForPGBatch)
                                If iMainSiteIndex <> -1 Then
                                    sPayGroupBatch = SiteGarviDex.Sites(iMainSiteIndex).PayGroupBatch
                                End If
                            Else
                                'Use the paygroup batch for this site
                                sPayGroupBatch = SiteGarviDex.Sites(iMainSiteIndex).PayGroupBatch
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Dim strPayLevelForStaff As String = GetPayLevelForStaff(StaffListItem, SitePayDetails)
        objSpecificKey = WelroDex.PayDetailsUtilsv2_0._PayLevels.modAPIPayLevels.GetPayLevelItemKey(strPayLevelForStaff, StaffListItem.PayGroup, sPayGroupBatch)
        objCommonGroupKey = WelroDex.PayDetailsUtilsv2_0._PayLevels.modAPIPayLevels.GetPayLevelItemKey(strPayLevelForStaff, "", sPayGroupBatch)
        objCommonGroupAndBatch = WelroDex.PayDetailsUtilsv2_0._PayLevels.modAPIPayLevels.GetPayLevelItemKey(strPayLevelForStaff, "", "")

        ' Lookup goes from most to least specific, and the first hit wins: level + pay group +
        ' batch, then level with any group in the same batch, then level with any group and no
        ' batch. Requires SitePayDetails to be set.
        If SitePayDetails.Levels.ContainsKey(objSpecificKey) Then
            sngRate = WelroDex.PayDetailsUtilsv2_0._PayLevels.modAPIPayLevels.GetHourlyRate(SitePayDetails.Levels(objSpecificKey), GetAge(StaffListItem, AtDate), "", False, blnExact, outMapping)

        ElseIf SitePayDetails.Levels.ContainsKey(objCommonGroupKey) Then
            sngRate = WelroDex.PayDetailsUtilsv2_0._PayLevels.modAPIPayLevels.GetHourlyRate(SitePayDetails.Levels(objCommonGroupKey), GetAge(StaffListItem, AtDate), "", False, blnExact, outMapping)

        Else
            'See if we have a set of pay levels for any pay group 
            If SitePayDetails.Levels.ContainsKey(objCommonGroupAndBatch) Then
                sngRate = WelroDex.PayDetailsUtilsv2_0._PayLevels.modAPIPayLevels.GetHourlyRate(SitePayDetails.Levels(objCommonGroupAndBatch), GetAge(StaffListItem, AtDate), "", False, blnExact, outMapping)
            End If
        End If

        If RegardlessIfNonAdmin OrElse (_comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS)) Then
            'Take as normal
            If blnExact Then
                Return StaffListItem.BaseHourlyRate
            Else
                Return sngRate
            End If
        Else
            'Return the value we are to use
            If StaffListItem.HideFromNonAdminUsers Then
                Return 0
            ElseIf blnExact Then
                Return StaffListItem.BaseHourlyRate
            Else
                Return sngRate
            End If
        End If

    End Function

    ''' <summary>
    ''' Gets the hourly normal rate, which is the higher of either the central rate or the local rate. If current user is not an admin user, value depends on settings on this user
    ''' </summary>
    ''' <param name="StaffListItem"></param>
    ''' <param name="AtDate"></param>
    ''' <param name="SitePayDetails"></param>
    ''' <param name="SiteGarviDex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetBaseHourlyRate(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal AtDate As Date, ByVal SitePayDetails As ObsaTo.Core.PayDetails, ByVal SiteGarviDex As clGarviDexSettings, Optional ByVal RegardlessIfNonAdmin As Boolean = False, Optional ByRef outMapping As String = "") As Single
        ' Same as the GarviDexSettings overload, except that SitePayDetails may be Nothing.
        Dim blnExact As Boolean = True
        Dim sngRate As Single
        Dim sPayGroupBatch As String
        Dim objSpecificKey As ObsaTo.Core.PayLevelItemKey
        Dim objCommonGroupKey As ObsaTo.Core.PayLevelItemKey
        Dim objCommonGroupAndBatch As ObsaTo.Core.PayLevelItemKey
        Dim sMainSiteForPGBatch As String
        Dim iMainSiteIndex As Integer

        sngRate = 0
        sPayGroupBatch = ""

        If SiteGarviDex.UsePayGroupBatches Then
            If StaffListItem.Sites IsNot Nothing Then
                If StaffListItem.Sites.Count > 0 Then
                    If StaffListItem.Sites(0) <> "" Then
                        iMainSiteIndex = SiteGarviDex.Sites.IndexOf(StaffListItem.Sites(0))
                        If iMainSiteIndex <> -1 Then
                            If (SiteGarviDex.Sites(iMainSiteIndex).SeparatePayrollForMainSite <> "") Then
                                'Use tghe paygroup batch for the main site
                                sMainSiteForPGBatch = SiteGarviDex.Sites(iMainSiteIndex).SeparatePayrollForMainSite
                                iMainSiteIndex = SiteGarviDex.Sites.IndexOf(sMainSiteForPGBatch)
                                If iMainSiteIndex <> -1 Then
                                    sPayGroupBatch = SiteGarviDex.Sites(iMainSiteIndex).PayGroupBatch
                                End If
                            Else
                                'Use the paygroup batch for this site
                                sPayGroupBatch = SiteGarviDex.Sites(iMainSiteIndex).PayGroupBatch
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Dim strPayLevelForStaff As String = GetPayLevelForStaff(StaffListItem, SitePayDetails)
        objSpecificKey = WelroDex.PayDetailsUtilsv2_0._PayLevels.modAPIPayLevels.GetPayLevelItemKey(strPayLevelForStaff, StaffListItem.PayGroup, sPayGroupBatch)
        objCommonGroupKey = WelroDex.PayDetailsUtilsv2_0._PayLevels.modAPIPayLevels.GetPayLevelItemKey(strPayLevelForStaff, "", sPayGroupBatch)
        objCommonGroupAndBatch = WelroDex.PayDetailsUtilsv2_0._PayLevels.modAPIPayLevels.GetPayLevelItemKey(strPayLevelForStaff, "", "")

        ' SitePayDetails may be Nothing here, as GetPayLevelForStaff allows it. No rate is then
        ' looked up, and because blnExact is still True the staff member's own BaseHourlyRate is
        ' returned.
        If SitePayDetails IsNot Nothing AndAlso SitePayDetails.Levels.ContainsKey(objSpecificKey) Then
            sngRate = WelroDex.PayDetailsUtilsv2_0._PayLevels.modAPIPayLevels.GetHourlyRate(SitePayDetails.Levels(objSpecificKey), GetAge(StaffListItem, AtDate), "", False, blnExact, outMapping)

        ElseIf SitePayDetails IsNot Nothing AndAlso SitePayDetails.Levels.ContainsKey(objCommonGroupKey) Then
            sngRate = WelroDex.PayDetailsUtilsv2_0._PayLevels.modAPIPayLevels.GetHourlyRate(SitePayDetails.Levels(objCommonGroupKey), GetAge(StaffListItem, AtDate), "", False, blnExact, outMapping)

        Else
            'See if we have a set of pay levels for any pay group 
            If SitePayDetails IsNot Nothing AndAlso SitePayDetails.Levels.ContainsKey(objCommonGroupAndBatch) Then
                sngRate = WelroDex.PayDetailsUtilsv2_0._PayLevels.modAPIPayLevels.GetHourlyRate(SitePayDetails.Levels(objCommonGroupAndBatch), GetAge(StaffListItem, AtDate), "", False, blnExact, outMapping)
            End If
        End If

        If RegardlessIfNonAdmin OrElse _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
            'Take as normal
            If blnExact Then
                Return StaffListItem.BaseHourlyRate
            Else
                Return sngRate
            End If
        Else
            'Return the value we are to use
            If StaffListItem.HideFromNonAdminUsers Then
                Return 0
            ElseIf blnExact Then
                Return StaffListItem.BaseHourlyRate
            Else
                Return sngRate
            End If
        End If

    End Function

    ''' <summary>
    ''' Gets the extra hourly rate corresponding with the alternate rate field for the site
    ''' </summary>
    ''' <param name="StaffListItem"></param>
    ''' <param name="AltRateName"></param>
    ''' <param name="AtDate"></param>
    ''' <param name="SitePayLevels"></param>
    ''' <param name="SiteGarviDex"></param>
    ''' <param name="SitePayLevelAutoAdjust"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAltHourlyRate(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal AltRateName As String, ByVal AtDate As Date, ByVal SitePayLevels As clPayLevels, ByVal SiteGarviDex As clGarviDexSettings, ByVal SitePayLevelAutoAdjust As clQualifications, Optional ByVal RegardlessIfNonAdmin As Boolean = False, Optional ByRef outMapping As String = "") As Single
        Dim blnExact As Boolean = True
        Dim sngRate As Single
        Dim sPayGroupBatch As String
        Dim iPayGroupIndex As Integer
        Dim sMainSiteForPGBatch As String
        Dim iMainSiteIndex As Integer

        sngRate = 0
        sPayGroupBatch = ""

        If StaffListItem.Sites IsNot Nothing Then
            If StaffListItem.Sites.Count > 0 Then
                If StaffListItem.Sites(0) <> "" Then
                    iMainSiteIndex = SiteGarviDex.Sites.IndexOf(StaffListItem.Sites(0))
                    If iMainSiteIndex <> -1 Then
                        If (SiteGarviDex.Sites(iMainSiteIndex).SeparatePayrollForMainSite <> "") Then
                            'Use tghe paygroup batch for the main site
                            sMainSiteForPGBatch = SiteGarviDex.Sites(iMainSiteIndex).SeparatePayrollForMainSite
                            iMainSiteIndex = SiteGarviDex.Sites.IndexOf(sMainSiteForPGBatch)
                            If iMainSiteIndex <> -1 Then
                                sPayGroupBatch = SiteGarviDex.Sites(iMainSiteIndex).PayGroupBatch
                            End If
                        Else
                            'Use the paygroup batch for this site
                            sPayGroupBatch = SiteGarviDex.Sites(iMainSiteIndex).PayGroupBatch
                        End If
                    End If
                End If
            End If
        End If

        iPayGroupIndex = SitePayLevels.IndexOf(_comodMain.GetPayLevel(StaffListItem.PayLevelAdjust, StaffListItem.PayLevelAdjustDate, SitePayLevelAutoAdjust, StaffListItem.PayLevel), StaffListItem.PayGroup, sPayGroupBatch)

        If iPayGroupIndex <> -1 Then
            ' A matched pay level with an empty PayGroup gives no rate from the level. blnExact
            ' then stays True, and the staff member's own AltRates entry is used.
            If SitePayLevels(iPayGroupIndex).PayGroup <> "" Then
                sngRate = SitePayLevels(iPayGroupIndex).GetHourlyRate(GetAge(StaffListItem, AtDate), AltRateName, False, blnExact, outMapping)
            End If
        End If

        If RegardlessIfNonAdmin OrElse (_comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS)) Then
            'Take as normal
            If blnExact Then
                ' When exact, an AltRateName missing from AltRates yields 0 rather than an error.
                If StaffListItem.AltRates.ContainsKey(AltRateName) Then
                    Return StaffListItem.AltRates.Item(AltRateName).Rate
                Else
                    Return 0
                End If
            Else
                Return sngRate
            End If
        Else
            'Return the value we are to use
            If StaffListItem.HideFromNonAdminUsers Then
                Return 0
            ElseIf blnExact Then
                If StaffListItem.AltRates.ContainsKey(AltRateName) Then
                    Return StaffListItem.AltRates.Item(AltRateName).Rate
                Else
                    Return 0
                End If
            Else
                Return sngRate
            End If
        End If

    End Function

    Public Function GetAltHourlyRate(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal AltRateName As String, ByVal AtDate As Date, ByVal SitePayDetails As ObsaTo.Core.PayDetails, ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings, Optional ByVal RegardlessIfNonAdmin As Boolean = False, Optional ByRef outMapping As String = "") As Single

        Dim blnExact As Boolean = True
        Dim sngRate As Single
        Dim sPayGroupBatch As String
        Dim objSpecificKey As ObsaTo.Core.PayLevelItemKey
        Dim sMainSiteForPGBatch As String
        Dim iMainSiteIndex As Integer

        sngRate = 0
        sPayGroupBatch = ""

        ' The batch is read whatever UsePayGroupBatches says.
        If StaffListItem.Sites IsNot Nothing Then
            If StaffListItem.Sites.Count > 0 Then
                If StaffListItem.Sites(0) <> "" Then
                    iMainSiteIndex = WelroDex.GarviDexSettingsUtilsv2_0._GarviDexSites.modAPIGarviDexSites.IndexOf(SiteGarviDex.Sites, CStr(StaffListItem.Sites(0)))
                    If iMainSiteIndex <> -1 Then
                        If (SiteGarviDex.Sites(iMainSiteIndex).SeparatePayrollForMainSite <> "") Then
                            'Use tghe paygroup batch for the main site
                            sMainSiteForPGBatch = SiteGarviDex.Sites(iMainSiteIndex).SeparatePayrollForMainSite
                            iMainSiteIndex = WelroDex.GarviDexSettingsUtilsv2_0._GarviDexSites.modAPIGarviDexSites.IndexOf(SiteGarviDex.Sites, sMainSiteForPGBatch)
                            If iMainSiteIndex <> -1 Then
                                sPayGroupBatch = SiteGarviDex.Sites(iMainSiteIndex).PayGroupBatch
                            End If
                        Else
                            'Use the paygroup batch for this site
                            sPayGroupBatch = SiteGarviDex.Sites(iMainSiteIndex).PayGroupBatch
                        End If
                    End If
                End If
            End If
        End If

        Dim strPayLevelForStaff As String = GetPayLevelForStaff(StaffListItem, SitePayDetails)
        ' Only the fully specific key is tried for alternate rates; there is no any-group fallback
        ' as in GetBaseHourlyRate. Staff with no pay group, or with no matching level + group +
        ' batch entry, get their own AltRates value or 0.
        If StaffListItem.PayGroup <> "" Then
            objSpecificKey = WelroDex.PayDetailsUtilsv2_0._PayLevels.modAPIPayLevels.GetPayLevelItemKey(strPayLevelForStaff, StaffListItem.PayGroup, sPayGroupBatch)
            ' Requires SitePayDetails to be set whenever the staff member has a pay group.
            If SitePayDetails.Levels.ContainsKey(objSpecificKey) Then
                sngRate = WelroDex.PayDetailsUtilsv2_0._PayLevels.modAPIPayLevels.GetHourlyRate(SitePayDetails.Levels(objSpecificKey), GetAge(StaffListItem, AtDate), AltRateName, False, blnExact, outMapping)
            End If
        End If

        If RegardlessIfNonAdmin OrElse (_comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS)) Then
            'Take as normal
            If blnExact Then
                If StaffListItem.AltRates.ContainsKey(AltRateName) Then
                    Return StaffListItem.AltRates.Item(AltRateName).Rate
                Else
                    Return 0
                End If
            Else
                Return sngRate
            End If
        Else
            'Return the value we are to use
            If StaffListItem.HideFromNonAdminUsers Then
                Return 0
            ElseIf blnExact Then
                If StaffListItem.AltRates.ContainsKey(AltRateName) Then
                    Return StaffListItem.AltRates.Item(AltRateName).Rate
                Else
                    Return 0
                End If
            Else
                Return sngRate
            End If
        End If

    End Function

    Public Function GetAltHourlyRate(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal AltRateName As String, ByVal AtDate As Date, ByVal SitePayDetails As ObsaTo.Core.PayDetails, ByVal SiteGarviDex As clGarviDexSettings, Optional ByVal RegardlessIfNonAdmin As Boolean = False, Optional ByRef outMapping As String = "") As Single
        Dim blnExact As Boolean = True
        Dim sngRate As Single
        Dim sPayGroupBatch As String
        Dim objSpecificKey As ObsaTo.Core.PayLevelItemKey
        Dim sMainSiteForPGBatch As String
        Dim iMainSiteIndex As Integer

        sngRate = 0
        sPayGroupBatch = ""

        If StaffListItem.Sites IsNot Nothing Then
            If StaffListItem.Sites.Count > 0 Then
                If StaffListItem.Sites(0) <> "" Then
                    iMainSiteIndex = SiteGarviDex.Sites.IndexOf(StaffListItem.Sites(0))
                    If iMainSiteIndex <> -1 Then
                        If (SiteGarviDex.Sites(iMainSiteIndex).SeparatePayrollForMainSite <> "") Then
                            'Use tghe paygroup batch for the main site
                            sMainSiteForPGBatch = SiteGarviDex.Sites(iMainSiteIndex).SeparatePayrollForMainSite
                            iMainSiteIndex = SiteGarviDex.Sites.IndexOf(sMainSiteForPGBatch)
                            If iMainSiteIndex <> -1 Then
                                sPayGroupBatch = SiteGarviDex.Sites(iMainSiteIndex).PayGroupBatch
                            End If
                        Else
                            'Use the paygroup batch for this site
                            sPayGroupBatch = SiteGarviDex.Sites(iMainSiteIndex).PayGroupBatch
                        End If
                    End If
                End If
            End If
        End If

        Dim strPayLevelForStaff As String = GetPayLevelForStaff(StaffListItem, SitePayDetails)
        ' Same rules as the GarviDexSettings overload above: specific key only, and own AltRates
        ' value otherwise.
        If StaffListItem.PayGroup <> "" Then
            objSpecificKey = WelroDex.PayDetailsUtilsv2_0._PayLevels.modAPIPayLevels.GetPayLevelItemKey(strPayLevelForStaff, StaffListItem.PayGroup, sPayGroupBatch)
            If SitePayDetails IsNot Nothing AndAlso SitePayDetails.Levels.ContainsKey(objSpecificKey) Then
                sngRate = WelroDex.PayDetailsUtilsv2_0._PayLevels.modAPIPayLevels.GetHourlyRate(SitePayDetails.Levels(objSpecificKey), GetAge(StaffListItem, AtDate), AltRateName, False, blnExact, outMapping)
            End If
        End If

        If RegardlessIfNonAdmin OrElse _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
            'Take as normal
            If blnExact Then
                If StaffListItem.AltRates.ContainsKey(AltRateName) Then
                    Return StaffListItem.AltRates.Item(AltRateName).Rate
                Else
                    Return 0
                End If
            Else
                Return sngRate
            End If
        Else
            'Return the value we are to use
            If StaffListItem.HideFromNonAdminUsers Then
                Return 0
            ElseIf blnExact Then
                If StaffListItem.AltRates.ContainsKey(AltRateName) Then
                    Return StaffListItem.AltRates.Item(AltRateName).Rate
                Else
                    Return 0
                End If
            Else
                Return sngRate
            End If
        End If

    End Function

    ''' <summary>
    ''' Gets the pay level for the staff, either a specific pay level or the current PayLevel
    ''' </summary>
    ''' <param name="StaffListItem"></param>
    ''' <param name="SitePayDetails"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetPayLevelForStaff(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal SitePayDetails As ObsaTo.Core.PayDetails) As String
        Dim objAuto As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.PayLevelAutoChangeItem)                'Autos item for level
        Dim sKey As String                                                  'Key for current selection item
        Dim objItemKey As ObsaTo.Core.OptionalDate                              'Key for current date
        Dim dtNow As Date
        Dim dtDate As Date
        Dim dtActual As Date
        Dim i As Integer
        Dim objForwardChange As ObsaTo.Core.PayLevelAutoChangeItem

        If SitePayDetails IsNot Nothing Then
            objAuto = SitePayDetails.LevelAutoChange
            'Get the first level
            sKey = StaffListItem.PayLevelAdjust
            ' With no auto-change keyed by PayLevelAdjust, or with no pay details at all, the
            ' staff member's own PayLevel is returned unchanged.
            If objAuto.ContainsKey(sKey) Then
                objForwardChange = objAuto(sKey)
                objItemKey = StaffListItem.PayLevelAdjustDate

                ' Without an adjust date, the auto-change's base PayLevel is used, not the staff
                ' member's own PayLevel.
                If objItemKey.Set Then

                    'Overrides on the basis of effective date
                    dtNow = Now
                    dtDate = dtNow.Date

                    ' Only the date parts are compared, so a change takes effect from the start of
                    ' the adjust date.
                    dtActual = objItemKey.Value.Date
                    ' An empty PayLevel sends even a future adjust date through the scan. Only an
                    ' entry with a negative month offset can match then, so this normally ends at
                    ' the auto-change's own PayLevel.
                    If dtDate >= dtActual OrElse StaffListItem.PayLevel = "" Then
                        'See if any actual change yes

                        For i = (objForwardChange.Entries.Count - 1) To 0 Step -1
                            ' Entries are scanned from the last back to the first, so the last
                            ' entry in list order whose month offset has passed wins. With entries
                            ' at 6 and 12 months and today 8 months after the adjust date, the
                            ' 6-month entry's SetTo is returned.
                            If (dtDate >= (dtActual.AddMonths(objForwardChange.Entries(i).MonthToChange))) Then
                                Return objForwardChange.Entries(i).SetTo
                            End If
                        Next i

                        'Default
                        Return objForwardChange.PayLevel
                    Else
                        Return StaffListItem.PayLevel
                    End If

                Else
                    Return objForwardChange.PayLevel
                End If

            Else
                Return StaffListItem.PayLevel

            End If
        Else
            'No pay details- probably due to permissions
            Return StaffListItem.PayLevel
        End If

    End Function

    ''' <summary>
    ''' Sets the new value for one of the alternate rates on the site (assumes that it is non-parallel)
    ''' </summary>
    ''' <param name="StaffListItem"></param>
    ''' <param name="ForColumnName"></param>
    ''' <param name="Rate"></param>
    ''' <remarks></remarks>
    Sub SetAltHourlyRate(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal ForColumnName As String, ByVal Rate As Single)
        ' ForColumnName must already be in AltRates. The existing entry's rate is changed in
        ' place; nothing is added.
        StaffListItem.AltRates.Item(ForColumnName).Rate = Rate
    End Sub


    ''' <summary>
    ''' Returns the payroll code for the Alternate Rate with the specified name (as AltRateName) on this staff member
    ''' We return the code for a Parallel Payroll, if requested.
    ''' </summary>
    ''' <param name="StaffListItem"></param>
    ''' <param name="ForColumnName"></param>
    ''' <param name="RunningParallel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetPayrollCodeForAltHourlyRate(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal ForColumnName As String, ByVal RunningParallel As Boolean) As String
        ' A name not in AltRates gives an empty payroll code, whether or not the run is parallel.
        If Not StaffListItem.AltRates.ContainsKey(ForColumnName) Then
            Return ""
        Else
            If RunningParallel Then
                Return StaffListItem.AltRates(ForColumnName).ParallelPayrollCode
            Else
                Return StaffListItem.AltRates(ForColumnName).PayrollCode
            End If
        End If

    End Function

    ''' <summary>
    ''' Gets the age at a given date
    ''' </summary>
    ''' <param name="AtDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetAge(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal AtDate As Date) As Integer
        Dim dtDob As Date
        Dim dtDate As Date
        Dim i As Integer

        ' An unset DOB gives age 0, and that 0 is passed to the pay level rate lookups as the age.
        If Not StaffListItem.DOB.Set Then
            Return 0
        Else
            'Do a year adjusment
            i = AtDate.Year - StaffListItem.DOB.Value.Year

            'Remove month/day
            dtDob = CDate(Format(StaffListItem.DOB.Value, "yyyy") & "-01-01")
            dtDate = CDate(Format(AtDate, "yyyy") & "-01-01")

            ' Both dates are pinned to the first of January, so this is only negative when AtDate
            ' is in an earlier year than the DOB. The result is the plain difference in calendar
            ' years: a DOB in year Y gives 20 for any AtDate in year Y+20, before or after the
            ' birthday.
            If DateDiff(DateInterval.Day, dtDob, dtDate) < 0 Then
                i = i - 1
            End If
            Return i
        End If

    End Function

    Function FullName(ByVal SiteCode As String, ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal SurnameFirst As Boolean, ByVal UseDisplayNameIfAvailable As Boolean, ByVal IsUseXero As Boolean, ByVal IsPayroll As Boolean, Optional ByVal PrependPayrollCodeIfAvailable As Boolean = False, Optional ByVal DoNotShowBracesOnNonPayroll As Boolean = False, Optional ByVal IndicateTerminated As Boolean = False, Optional ByVal ParallelPayrun As Boolean = False) As String
        Dim sDispName As String
        Dim strFullName As String

        strFullName = ""
        ' The terminated marker and payroll code go before the name, and the non-payroll
        ' parentheses below wrap them too, e.g. "((Terminated) P1 Surname, First)".
        If IsTerminated(StaffListItem) AndAlso IndicateTerminated Then
            strFullName = "(Terminated) "
        End If

        ' Payroll codes are never prefixed when Xero is in use. ParallelPayrun picks the parallel
        ' code instead of the external one.
        If PrependPayrollCodeIfAvailable AndAlso Not IsUseXero Then
            Dim sPayrollCode As String
            If ParallelPayrun Then
                sPayrollCode = StaffListItem.ParallelPayrollCode
            Else
                sPayrollCode = StaffListItem.ExternalPayrollCode
            End If
            If sPayrollCode = "" Then
                'No code provided
            Else
                strFullName = strFullName & sPayrollCode & " "
            End If
        End If

        ' Payroll output always uses first name and surname, ignoring any site display name.
        ' SiteInfo(SiteCode) is only read when a display name is wanted.
        If IsPayroll Then
            sDispName = ""
        Else
            If UseDisplayNameIfAvailable Then
                sDispName = StaffListItem.SiteInfo(SiteCode).DispName
            Else
                sDispName = ""
            End If
        End If

        ' First name and surname are trimmed; a display name is used as stored.
        If sDispName = "" Then
            If StaffListItem.Surname = "" Then
                'If no surmame, just show firstname
                If StaffListItem.FirstName = "" Then
                    ' sDispName is always empty on this path, so only "No Name" is appended.
                    strFullName = strFullName & sDispName & "No Name"
                Else
                    strFullName = strFullName & StaffListItem.FirstName.Trim
                End If
            Else
                If StaffListItem.FirstName = "" Then
                    'Just surname
                    strFullName = strFullName & StaffListItem.Surname.Trim
                Else
                    If SurnameFirst Then
                        strFullName = strFullName & StaffListItem.Surname.Trim & ", " & StaffListItem.FirstName.Trim
                    Else
                        strFullName = strFullName & StaffListItem.FirstName.Trim & " " & StaffListItem.Surname.Trim
                    End If

                End If
            End If
        Else
            strFullName = strFullName & sDispName
        End If

        ' DoNotShowBracesOnNonPayroll drops the parentheses but not the prefixes.
        If StaffListItem.IsNonPayroll Then
            If Not DoNotShowBracesOnNonPayroll Then
                strFullName = "(" & strFullName & ")"
            End If
        End If

        Return strFullName
    End Function


    ''' <summary>
    ''' Whether the staff member is in the supplied department (used for filtering)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function IsInDepartment(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal SiteCode As String, ByVal Department As String, ByVal SiteGarviDex As clGarviDexSettings) As Boolean

        ' An empty department filter matches every staff member.
        If Department = "" Then
            Return True
        ElseIf StaffListItem.SiteInfo(SiteCode).Departments.Count = 0 Then
            If SiteGarviDex.Departments.Count > 0 Then
                Return (Department = SiteGarviDex.Departments(0).Name)
            Else
                Return False
            End If
        End If

        Return StaffListItem.SiteInfo(SiteCode).Departments.Contains(Department)
    End Function

    Function IsInDepartment(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal SiteCode As String, ByVal Department As List(Of String), ByVal SiteGarviDex As clGarviDexSettings) As Boolean

        'Returns TRUE if staff member is any one of the clDepartment.Names in the PassedDepartments array. The array might be Nothing- that should return true
        Dim blnInUse As Boolean 'Whether any departments are in use
        Dim blnInDept As Boolean    'Whether staff are in the specific department

        ' A filter that is Nothing or empty matches every staff member.
        If Department Is Nothing OrElse Department.Count = 0 Then
            Return True
        Else
            'Is dept valid?
            blnInUse = False
            ' The filter is first checked against the site's departments. If none of the requested
            ' names exist there, False is returned, even when the staff member's own department
            ' list holds one of them.
            For i = 0 To (Department.Count - 1)
                If SiteGarviDex.Departments.IndexOf(Department(i)) <> -1 Then
                    blnInUse = True
                    Exit For
                End If
            Next i
            If Not blnInUse Then
                Return False    'Will never be due to invalid
            Else

                'Staff is in any of them?
                For i = 0 To (Department.Count - 1)
                    ' Any single match is enough, so the order of the list does not change the
                    ' result.
                    blnInDept = IsInDepartment(StaffListItem, SiteCode, Department(i), SiteGarviDex)
                    If blnInDept Then
                        Return blnInDept
                    End If
                Next i

                Return blnInDept '(Will be false)
            End If
        End If

    End Function

    Function IsInDepartment(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal SiteCode As String, ByVal Department As String, ByVal SiteDepts As ObsaTo.Core.Departments) As Boolean

        If Department = "" Then
            Return True
        ElseIf StaffListItem.SiteInfo(SiteCode).Departments.Count = 0 Then

            If SiteDepts.Items.Count > 0 Then
                Return (Department = SiteDepts.Items.Keys(0))
            Else
                Return False
            End If
        End If

        Return StaffListItem.SiteInfo(SiteCode).Departments.Contains(Department)
    End Function

    Function IsInDepartment(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal SiteCode As String, ByVal Department As List(Of String), ByVal SiteDepts As ObsaTo.Core.Departments) As Boolean

        'Returns TRUE if staff member is any one of the clDepartment.Names in the PassedDepartments array. The array might be Nothing- that should return true
        Dim blnInUse As Boolean 'Whether any departments are in use
        Dim blnInDept As Boolean    'Whether staff are in the specific department

        If Department Is Nothing OrElse Department.Count = 0 Then
            Return True
        Else
            'Is dept valid?
            blnInUse = False
            ' Same rule as above, checked against the keys of SiteDepts.Items.
            For i = 0 To (Department.Count - 1)
                If SiteDepts.Items.ContainsKey(Department(i)) Then
                    blnInUse = True
                    Exit For
                End If
            Next i
            If Not blnInUse Then
                Return False    'Will never be due to invalid
            Else

                'Staff is in any of them?
                For i = 0 To (Department.Count - 1)
                    blnInDept = IsInDepartment(StaffListItem, SiteCode, Department(i), SiteDepts)
                    If blnInDept Then
                        Return blnInDept
                    End If
                Next i

                Return blnInDept '(Will be false)
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the list of departments that this staff member is available within on the specified site
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetDepartments(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal SiteCode As String) As List(Of String)
        Dim lstRet As New List(Of String)
        Dim i As Integer

        For i = 0 To StaffListItem.SiteInfo(SiteCode).Departments.Count - 1
            lstRet.Add(CType(StaffListItem.SiteInfo(SiteCode).Departments(i), String))
        Next i

        ' With no departments of its own, the staff member gets the first department from the
        ' global settings, unless departments are centrally owned. The list can still come back
        ' empty. This overload reads _comodFiles.GarviDex, not a passed setting.
        If lstRet.Count = 0 Then
            If _comodFiles.GarviDex.DepartmentOption <> ObsaTo.Core.DeptsControlledBy.CENTRAL AndAlso _comodFiles.GarviDex.Departments.Count > 0 Then
                lstRet.Add(_comodFiles.GarviDex.Departments(0).Name)
            End If

        End If
        Return lstRet

    End Function

    ''' <summary>
    ''' Returns the list of departments that this staff member is available within on the specified site
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetDepartments(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal SiteCode As String, ByVal SiteDepts As ObsaTo.Core.Departments) As List(Of String)
        Dim lstRet As New List(Of String)
        Dim i As Integer

        For i = 0 To StaffListItem.SiteInfo(SiteCode).Departments.Count - 1
            lstRet.Add(CType(StaffListItem.SiteInfo(SiteCode).Departments(i), String))
        Next i

        ' Same fallback as above, driven by SiteDepts.ControlledBy instead of the global settings.
        If lstRet.Count = 0 Then
            If SiteDepts.ControlledBy <> ObsaTo.Core.DeptsControlledBy.CENTRAL AndAlso SiteDepts.Items.Count > 0 Then
                lstRet.Add(SiteDepts.Items.Keys(0))
            End If

        End If
        Return lstRet

    End Function


    ''' <summary>
    ''' Returns the Default Department for the member at this site
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetDefaultDepartment(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal SiteCode As String, ByVal SiteGarviDex As clGarviDexSettings) As String
        ' Unlike GetDepartments, the fallback to the first department applies however departments
        ' are owned. Returns "" when there are none.
        If StaffListItem.SiteInfo(SiteCode).Departments.Count > 0 Then
            Return CStr(StaffListItem.SiteInfo(SiteCode).Departments(0))

        ElseIf SiteGarviDex.Departments.Count > 0 Then
            Return SiteGarviDex.Departments(0).Name
        Else
            Return ""
        End If

    End Function


    ''' <summary>
    ''' Returns the Default Department for the member at this site
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetDefaultDepartment(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal SiteCode As String, ByVal SiteDepts As ObsaTo.Core.Departments) As String
        ' Same fallback order as above, with the first key of SiteDepts.Items as the default.
        If StaffListItem.SiteInfo(SiteCode).Departments.Count > 0 Then
            Return CStr(StaffListItem.SiteInfo(SiteCode).Departments(0))

        ElseIf SiteDepts.Items.Count > 0 Then
            Return SiteDepts.Items.Keys(0)
        Else
            Return ""
        End If

    End Function

    Function InQualification(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal SiteCode As String, ByVal QualificationCode As String) As Boolean
        Return StaffListItem.SiteInfo(SiteCode).Qualifications.ContainsKey(QualificationCode)
    End Function

    Function InQualification(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal SiteCode As String, ByVal Qualifications As ObsaTo.Core.APIUnorderedUniqueList(Of String)) As Boolean
        Dim i As Integer
        ' An empty list gives False, and membership of any one qualification is enough.
        For i = 0 To Qualifications.Count - 1
            If InQualification(StaffListItem, SiteCode, Qualifications(i)) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns whether this staff member's hours are to be ignored for the purpose of budgeting (which will exclude
    ''' them from Admin Reports but include them on the screen where times are entered)
    ''' </summary>
    ''' <param name="GetInternalValue">Do forwards look (by default we return TRUE for a part of the ForwardLook even if the value will be changing later on)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function ExcludeFromBudget(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal SiteCode As String, Optional ByVal GetInternalValue As Boolean = False, Optional ByVal OnlyCheckBudgetting As Boolean = False) As Boolean
        ' The order of checks matters. GetInternalValue returns the raw site flag only. A set site
        ' flag always excludes. OnlyCheckBudgetting stops before the permission rules. Only after
        ' that are non-admin users shown staff hidden from them, centrally or locally, as
        ' excluded.
        If GetInternalValue Then
            Return StaffListItem.SiteInfo(SiteCode).ExcludeFromBudget
        ElseIf StaffListItem.SiteInfo(SiteCode).ExcludeFromBudget Then
            Return True
        ElseIf OnlyCheckBudgetting Then
            'Normal
            Return False
        Else
            'User must have permission
            If _comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) Then
                'Normal
                Return False
            Else
                'Staff that are hidden from non-admin have their hours ignored for the purpose of budgeting calc.
                If StaffListItem.CentralOverrides.HideFromNonAdminUsers Then
                    'Treat as hidden from non admin
                    Return True
                ElseIf StaffListItem.HideFromNonAdminUsers Then
                    'Treat as hidden from non admin
                    Return True
                Else
                    'Normal
                    Return False
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' Gets the Structure object for the current paygroup for a staff member at the SITE level
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPayGroup(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal payUse As ObsaTo.Core.PayGroup) As ObsaTo.Core.Group
        Dim strStaff As String
        Dim i As Integer

        strStaff = StaffListItem.PayGroup
        ' The first group whose Name matches exactly wins. Nothing is returned when none matches.
        For i = 0 To payUse.Groups.Count - 1
            If payUse.Groups(i).Name = strStaff Then
                Return payUse.Groups(i)
            End If
        Next i
        'Not found
        Return Nothing


    End Function


    ''' <summary>
    ''' Gets the Structure object for the current paygroup for a staff member at the SITE level
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPayGroup(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal payUse As ObsaTo.Core.PayGroup, ByRef iGroup As Integer) As ObsaTo.Core.Group
        Dim strStaff As String
        Dim i As Integer

        strStaff = StaffListItem.PayGroup
        ' iGroup is reset first, so a miss always leaves -1 and never a stale index.
        iGroup = -1
        For i = 0 To payUse.Groups.Count - 1
            If payUse.Groups(i).Name = strStaff Then
                iGroup = i
                Return payUse.Groups(i)
            End If
        Next i
        'Not found
        Return Nothing


    End Function


    ''' <summary>
    ''' Gets the Structure object for the current paygroup for a staff member at the SITE level
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPayGroup(ByVal StaffRec As ObsaTo.Core.StaffListItem, ByVal payUse As clGroups.clPayGroup) As clGroups.clGroup
        Dim strStaff As String
        Dim i As Integer

        ' Same rules as the other GetPayGroup overloads, on the clGroups types.
        strStaff = StaffRec.PayGroup
        For i = 0 To payUse.Groups.Count - 1
            If payUse.Groups(i).Name = strStaff Then
                Return payUse.Groups(i)
            End If
        Next i
        'Not found
        Return Nothing


    End Function

    ''' <summary>
    ''' Determines which of any sites this staff member relates to, should be considered to be the main site if any site needs a main site
    ''' </summary>
    ''' <param name="StaffListItem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function ThisIsMainSiteForStaffMember(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal SiteCode As String, ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings) As Boolean
        'If the staff member is only rostered at one site, then consider that site to be the main site regardless of any settings
        Dim SoloSitePresent As Boolean = (StaffListItem.Sites.Count < 2)
        Dim c As Integer

        'Alternatively, if staff is not rostered at another site for which the other is the main site, then its also considered to be the main site
        If StaffListItem.Sites.Count > 1 Then
            ' With fewer than two sites the result is always True, even for a SiteCode the staff
            ' member is not linked to. Sites must not be Nothing.
            SoloSitePresent = False
            'Does the staff member have a main site?
            For c = 0 To SiteGarviDex.Sites.Count - 1
                ' True as soon as the staff member's first site is named as the separate payroll
                ' main site of any site in the settings, whatever SiteCode is.
                If StaffListItem.Sites.Count = 0 OrElse StaffListItem.Sites(0) = SiteGarviDex.Sites(c).SeparatePayrollForMainSite Then
                    SoloSitePresent = True
                    Exit For
                End If
            Next c

            If Not SoloSitePresent Then
                ' Otherwise only the staff member's first listed site counts as the main site.
                SoloSitePresent = (StaffListItem.Sites.Count = 0 OrElse StaffListItem.Sites(0) = SiteCode)
            End If
        End If

        Return SoloSitePresent
    End Function

    Function ThisIsMainSiteForStaffMember(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal SiteCode As String, ByVal SiteGarviDex As clGarviDexSettings) As Boolean
        'If the staff member is only rostered at one site, then consider that site to be the main site regardless of any settings
        Dim SoloSitePresent As Boolean = (StaffListItem.Sites.Count < 2)
        Dim c As Integer

        'Alternatively, if staff is not rostered at another site for which the other is the main site, then its also considered to be the main site
        If StaffListItem.Sites.Count > 1 Then
            ' Same rules as the GarviDexSettings overload.
            SoloSitePresent = False
            'Does the staff member have a main site?
            For c = 0 To SiteGarviDex.Sites.Count - 1
                If StaffListItem.Sites.Count = 0 OrElse StaffListItem.Sites(0) = SiteGarviDex.Sites(c).SeparatePayrollForMainSite Then
                    SoloSitePresent = True
                    Exit For
                End If
            Next c

            If Not SoloSitePresent Then
                SoloSitePresent = (StaffListItem.Sites.Count = 0 OrElse StaffListItem.Sites(0) = SiteCode)
            End If
        End If

        Return (SoloSitePresent)
    End Function

    ''' <summary>
    ''' Gets the default rate for the staff member
    ''' </summary>
    ''' <param name="StaffListItem">The Staff List Item to check against</param>
    ''' <param name="Name">The name of the allowance</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDefaultAllows(ByVal StaffListItem As ObsaTo.Core.StaffListItem, ByVal Name As String) As Single

        ' An allowance name not in DefaultAllows gives 0.
        If StaffListItem.DefaultAllows.ContainsKey(Name) Then
            Return StaffListItem.DefaultAllows.Item(Name)
        Else
            Return 0
        End If

    End Function

End Module
End Namespace
