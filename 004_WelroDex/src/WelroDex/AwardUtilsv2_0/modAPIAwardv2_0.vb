' Works out the pay values an award calculation uses for a pay-group column: its multiplier, its
' fixed rate and its base hourly rate. A site's customised award can override the column's own
' setting. Each function is overloaded for several column types, and for GetBaseRate also several
' staff types, and every overload follows the same pattern. -1 serves as the "not set" marker. An
' override is taken only when the customised award has an entry under the column's name whose
' adjustment type matches the value being asked for; otherwise the column's own value is returned.
' The module also holds a container class for collated timesheet rows over two-, four- and
' eight-week periods.
Namespace WelroDex.AwardUtilsv2_0
Partial Public Module modAPIAwardv2_0

    ''' <summary>
    ''' The multiplier starts at -1 and is replaced only by a customised-award entry of type MULTI
    ''' for this column's name. For example, with column.Mult 1.5 and a site entry of MULTI with
    ''' Mult 2, the result is 2. If that entry were FIX_RATE instead, the result is 1.5. With no
    ''' customised award the result is also 1.5.
    ''' </summary>
    Public Function GetMultiplier(ByVal column As ObsaTo.Core.PayGroup.Column, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
        Dim Mult As Single = -1
        Dim SiteCV As ObsaTo.Core.CustomisedAward

        If siteCustomisedAward IsNot Nothing Then
            SiteCV = siteCustomisedAward

            If SiteCV.Columns.Count > 0 Then
                If SiteCV.Columns.ContainsKey(column.Name) Then
                    If SiteCV.Columns.Item(column.Name).AdjustmentType = ObsaTo.Core.CustomisedAward.AdjustmentType.MULTI Then
                        Mult = SiteCV.Columns.Item(column.Name).Mult
                    End If
                End If
            End If

            SiteCV = Nothing
        End If

        ' This fallback also applies when a matching MULTI entry stores -1 itself, so -1 can never
        ' mask the column's own multiplier.
        If Mult = -1 Then Mult = column.Mult

        Return Mult
    End Function

    ''' <summary>
    ''' Same resolution for clGroups.clColumn. The Else branch resets Mult to -1, which matches its
    ''' starting value, so the outcome is unchanged.
    ''' </summary>
    Public Function GetMultiplier(ByVal column As clGroups.clColumn, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
        Dim Mult As Single = -1
        Dim SiteCV As ObsaTo.Core.CustomisedAward

        If siteCustomisedAward IsNot Nothing Then
            SiteCV = siteCustomisedAward

            If SiteCV.Columns.Count > 0 Then
                If SiteCV.Columns.ContainsKey(column.Name) Then
                    If SiteCV.Columns(column.Name).AdjustmentType = ObsaTo.Core.CustomisedAward.AdjustmentType.MULTI Then
                        Mult = SiteCV.Columns(column.Name).Mult
                    End If
                End If
            End If

            SiteCV = Nothing
        Else
            Mult = -1
        End If

        If Mult = -1 Then Mult = column.Mult

        Return Mult
    End Function

    ''' <summary>
    ''' Same resolution for submitted columns, except the fallback reads the column's Multiplier
    ''' property rather than Mult.
    ''' </summary>
    Public Function GetMultiplier(ByVal column As clSubmitted.clColumn, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
        Dim Mult As Single = -1
        Dim SiteCV As ObsaTo.Core.CustomisedAward

        If siteCustomisedAward IsNot Nothing Then
            SiteCV = siteCustomisedAward

            If SiteCV.Columns.Count > 0 Then
                If SiteCV.Columns.ContainsKey(column.Name) Then
                    If SiteCV.Columns(column.Name).AdjustmentType = ObsaTo.Core.CustomisedAward.AdjustmentType.MULTI Then
                        Mult = SiteCV.Columns(column.Name).Mult
                    End If
                End If
            End If

            SiteCV = Nothing
        Else
            Mult = -1
        End If

        If Mult = -1 Then Mult = column.Multiplier

        Return Mult
    End Function

    ''' <summary>
    ''' Same lookup as GetMultiplier, but only an entry whose adjustment type is FIX_RATE counts.
    ''' For example, with column.FixRate 20 and a site FIX_RATE entry of 25, the result is 25. A
    ''' MULTI entry leaves the result at 20.
    ''' </summary>
    Public Function GetFixedRate(ByVal column As ObsaTo.Core.PayGroup.Column, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
        Dim FixRate As Single = -1
        Dim SiteCV As ObsaTo.Core.CustomisedAward

        If siteCustomisedAward IsNot Nothing Then
            SiteCV = siteCustomisedAward

            If SiteCV.Columns.Count > 0 Then
                If SiteCV.Columns.ContainsKey(column.Name) Then
                    If SiteCV.Columns.Item(column.Name).AdjustmentType = ObsaTo.Core.CustomisedAward.AdjustmentType.FIX_RATE Then
                        FixRate = SiteCV.Columns.Item(column.Name).FixRate
                    End If
                End If
            End If

            SiteCV = Nothing
        End If

        ' When neither the site entry nor the column has a fixed rate, the caller gets -1 back.
        If FixRate = -1 Then FixRate = column.FixRate

        Return FixRate
    End Function

    ''' <summary>
    ''' clGroups.clColumn version of the fixed-rate lookup, with identical override and fallback
    ''' rules.
    ''' </summary>
    Public Function GetFixedRate(ByVal column As clGroups.clColumn, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward) As Single
        Dim FixRate As Single = -1
        Dim SiteCV As ObsaTo.Core.CustomisedAward

        If siteCustomisedAward IsNot Nothing Then
            SiteCV = siteCustomisedAward

            If SiteCV.Columns.Count > 0 Then
                If SiteCV.Columns.ContainsKey(column.Name) Then
                    If SiteCV.Columns(column.Name).AdjustmentType = ObsaTo.Core.CustomisedAward.AdjustmentType.FIX_RATE Then
                        FixRate = SiteCV.Columns(column.Name).FixRate
                    End If
                End If
            End If

            SiteCV = Nothing
        Else
            FixRate = -1
        End If

        If FixRate = -1 Then FixRate = column.FixRate

        Return FixRate
    End Function

    ''' <summary>
    ''' Finds the hourly base rate for one staff member in this column. The column's own FixRate
    ''' decides the route. At -1, the rate comes from the staff member's pay data for rateDate, and
    ''' the customised award is not consulted at all. Otherwise a site FIX_RATE override takes
    ''' precedence over the column's fixed rate.
    ''' </summary>
    Public Function GetBaseRate(ByVal column As ObsaTo.Core.PayGroup.Column, _
                                ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward, _
                                ByVal sitePayLevels As clPayLevels, _
                                ByVal siteGarvidex As clGarviDexSettings, _
                                ByVal sitePayLevelAutoAdjust As clQualifications, _
                                ByVal entUse As ObsaTo.Core.StaffListItem, _
                                ByVal rateDate As Date, _
                                ByVal includeRateRegardlessOfNonAdmin As Boolean) As Single

        ' Because this test reads only the column, a site FIX_RATE override cannot turn a
        ' staff-rate column into a fixed-rate one. For example, with column.FixRate -1 and a site
        ' entry of 35, the staff member's hourly rate is still used.
        If column.FixRate = -1 Then
            If column.UseAltRate = True Then
                ' With UseAltRate set, the alternative rate named by NameOrAltBaseRate is looked
                ' up instead of the ordinary base hourly rate.
                Return WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetAltHourlyRate(entUse, WelroDex.PayGroupUtilsv2_0.modAPIPayGroupv2_0.NameOrAltBaseRate(column), rateDate, sitePayLevels, siteGarvidex, sitePayLevelAutoAdjust, includeRateRegardlessOfNonAdmin, "")
            Else
                Return WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetBaseHourlyRate(entUse, rateDate, sitePayLevels, siteGarvidex, sitePayLevelAutoAdjust, includeRateRegardlessOfNonAdmin, "")
            End If
        End If

        Dim FixRate As Single = -1
        Dim SiteCV As ObsaTo.Core.CustomisedAward

        If siteCustomisedAward IsNot Nothing Then
            SiteCV = siteCustomisedAward

            If SiteCV.Columns.Count > 0 Then
                If SiteCV.Columns.ContainsKey(column.Name) Then
                    If SiteCV.Columns.Item(column.Name).AdjustmentType = ObsaTo.Core.CustomisedAward.AdjustmentType.FIX_RATE Then
                        ' A site entry holding -1 is skipped, so control falls through to the
                        ' column's fixed rate below.
                        If SiteCV.Columns.Item(column.Name).FixRate <> -1 Then
                            FixRate = SiteCV.Columns.Item(column.Name).FixRate
                        End If
                    End If
                End If
            End If

            SiteCV = Nothing
        End If

        ' Reaching here means column.FixRate is not -1, so this path never returns -1. For
        ' example, column 30 with no override gives 30, and a site override of 35 gives 35.
        If FixRate = -1 Then FixRate = column.FixRate

        Return FixRate
    End Function

    ''' <summary>
    ''' Overload for clGroups columns and clStaff.Entry staff. The rate lookups are methods on the
    ''' entry itself and receive empty strings for their last two arguments.
    ''' </summary>
    Public Function GetBaseRate(ByVal column As clGroups.clColumn, _
                                ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward, _
                                ByVal entUse As clStaff.Entry, _
                                ByVal rateDate As Date, _
                                ByVal includeRateRegardlessOfNonAdmin As Boolean) As Single

        If column.FixRate = -1 Then
            If column.UseAltRate = True Then
                Return entUse.GetAltHourlyRate(column.NameOrAltBaseRate, rateDate, includeRateRegardlessOfNonAdmin, "", "")
            Else
                Return entUse.GetBaseHourlyRate(rateDate, includeRateRegardlessOfNonAdmin, "", "")
            End If
        End If

        Dim FixRate As Single = -1
        Dim SiteCV As ObsaTo.Core.CustomisedAward

        If siteCustomisedAward IsNot Nothing Then
            SiteCV = siteCustomisedAward

            If SiteCV.Columns.Count > 0 Then
                If SiteCV.Columns.ContainsKey(column.Name) Then
                    If SiteCV.Columns(column.Name).AdjustmentType = ObsaTo.Core.CustomisedAward.AdjustmentType.FIX_RATE Then
                        If SiteCV.Columns(column.Name).FixRate <> -1 Then
                            FixRate = SiteCV.Columns(column.Name).FixRate
                        End If
                    End If
                End If
            End If

            SiteCV = Nothing
        Else
            FixRate = -1
        End If

        If FixRate = -1 Then FixRate = column.FixRate

        Return FixRate
    End Function

    ''' <summary>
    ''' Overload that passes site PayDetails to the staff-level lookups instead of pay levels and
    ''' qualification settings. The fixed-rate branch is the same as in the other overloads.
    ''' </summary>
    Public Function GetBaseRate(ByVal column As clGroups.clColumn, _
                                ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward, _
                                ByVal sitePayDetails As ObsaTo.Core.PayDetails, _
                                ByVal siteGarvidex As clGarviDexSettings, _
                                ByVal entUse As ObsaTo.Core.StaffListItem, _
                                ByVal rateDate As Date, _
                                ByVal includeRateRegardlessOfNonAdmin As Boolean) As Single

        If column.FixRate = -1 Then
            If column.UseAltRate = True Then
                Return WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetAltHourlyRate(entUse, column.NameOrAltBaseRate, rateDate, sitePayDetails, siteGarvidex, includeRateRegardlessOfNonAdmin, "")
            Else
                Return WelroDex.StaffUtilsv2_0._StaffListItem.modAPIStaffListItem.GetBaseHourlyRate(entUse, rateDate, sitePayDetails, siteGarvidex, includeRateRegardlessOfNonAdmin, "")
            End If
        End If

        Dim FixRate As Single = -1
        Dim SiteCV As ObsaTo.Core.CustomisedAward

        If siteCustomisedAward IsNot Nothing Then
            SiteCV = siteCustomisedAward

            If SiteCV.Columns.Count > 0 Then
                If SiteCV.Columns.ContainsKey(column.Name) Then
                    If SiteCV.Columns(column.Name).AdjustmentType = ObsaTo.Core.CustomisedAward.AdjustmentType.FIX_RATE Then
                        If SiteCV.Columns(column.Name).FixRate <> -1 Then
                            FixRate = SiteCV.Columns(column.Name).FixRate
                        End If
                    End If
                End If
            End If

            SiteCV = Nothing
        Else
            FixRate = -1
        End If

        If FixRate = -1 Then FixRate = column.FixRate

        Return FixRate
    End Function

#Region "Two/Four Week Timesheet Classes"
    ''' <summary>
    ''' Class necessary to hold collated pay group information.
    ''' </summary>
    Partial Public Class EightFourTwoWeekBaseTS
        ''' <summary>
        ''' Collated rows for the two-week period, keyed by string.
        ''' </summary>
        Public TwoWeekTS As Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
        ''' <summary>
        ''' Collated rows for the four-week period, keyed by string.
        ''' </summary>
        Public FourWeekTS As Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
        ''' <summary>
        ''' Collated rows for the eight-week period, keyed by string.
        ''' </summary>
        Public EightWeekTS As Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
        ''' <summary>
        ''' Holds a Days record per string key; each record carries its own staff code.
        ''' </summary>
        Public LastFourWeekTS As Dictionary(Of String, Days)

        ''' <summary>
        ''' All four dictionaries are created empty here, so callers can add entries straight after
        ''' construction without checking for Nothing.
        ''' </summary>
        Public Sub New()
            TwoWeekTS = New Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
            EightWeekTS = New Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
            FourWeekTS = New Dictionary(Of String, modAPIAwardCollatedRowv2_0.CollatedTimesheetRow)
            LastFourWeekTS = New Dictionary(Of String, Days)
        End Sub

        ''' <summary>
        ''' Groups one staff code with one slot per day of a four-week span.
        ''' </summary>
        Public Class Days
            Public StaffCode As String
            ''' <summary>
            ''' The upper bound of 27 gives indices 0 through 27, that is 28 slots. Each slot stays
            ''' Nothing until a Day is assigned.
            ''' </summary>
            Public DayEntries(27) As Day '28 Days in 4 Weeks
        End Class

        Partial Public Class Day
        End Class
    End Class
#End Region

End Module
End Namespace
