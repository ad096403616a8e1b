' Loads one site's public holidays, global settings, accrual balances, pay levels and pay-level
' auto adjustments through the API helper modules, then converts each result for printing into a
' class field. Most loaders first call EnsureSiteSettings and CheckSiteCode (or TryLoadAccount),
' read, then convert. They call UnlockForm on ParentForm with ProgressCaption between steps. The
' two pay readers share the rule that a site with SeparatePayrollForMainSite set is read as that
' main site instead.
Namespace WelroDex
Partial Public Class clsSiteFiles
    ''' <summary>
    ''' Assigned only by _GetGlobalSettings_ForSite, and only when its read succeeds, so a failed
    ''' read leaves the earlier value in place.
    ''' </summary>
    Private SiteGlobals As clGlobalSettings

#Region "API Data"
    Public Sub _GetPubHols_ForSite()
        Dim SavedGlobals As Object
        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
        EnsureSiteSettings()
        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
        ' The PubHols global is captured here and restored by SetGlobalsToValue after the read, so
        ' this load leaves that global as it found it whether CheckSiteCode or ReadPubHols succeed
        ' or not.
        SavedGlobals = GetCurrentGlobalsValue(eGlobalFiles.PubHols)
        If CheckSiteCode(SiteCode) Then
            If _comodSerialise.ReadPubHols(ParentForm, "", False, True, True, True, True) Then
                _publicHolidays = Clone(_comodFiles.PubHols)
            End If
        End If
        SetGlobalsToValue(eGlobalFiles.PubHols, SavedGlobals)
        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
    End Sub

    Public Sub _GetGlobalSettings_ForSite()
        Dim NewUserSettings As ObsaTo.Core.UserSettings = Nothing
        Dim Mappings As ObsaTo.Core.Mappings = Nothing
        ' SiteGlobals is replaced only when ReadWithMappings returns True; the settings and
        ' mappings it fills are converted together, with UsingXero(False) passed as the third
        ' argument.
        If WelroDex.UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.ReadWithMappings(ParentForm, SiteCode, Nothing, NewUserSettings, Mappings, True, False) Then
            SiteGlobals = ConvertGlobalSettingsForPrinting(NewUserSettings, Mappings, UsingXero(False))
        End If
        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
    End Sub

    ''' <summary>
    ''' With IncludeAdjustments, each staff member's accruals are read one by one; otherwise the
    ''' site balances are converted directly. In both paths the staff codes in _accruals are then
    ''' rewritten.
    ''' </summary>
    Public Sub _GetAccruals_ForSite_PureAPI(ByVal Form As System.Windows.Forms.Form, ByVal ForDate As DateTime, ByVal IncludeAdjustments As Boolean)
        Dim i As Integer
        Dim j As Integer

        Dim CurrentBalances As New ObsaTo.Core.SiteAccrualBalances
        Dim CurrentPayGroup As ObsaTo.Core.PayGroup
        Dim CurrentAccrualListItem As ObsaTo.Core.AccrualsListItem
        Dim BalAsAt As ObsaTo.Core.OptionalDate
        Dim AccrualsList As ObsaTo.Core.AccrualsList
        Dim BalancesCount As Integer
        Dim StaffId As Long
        Dim ToReturn As ObsaTo.Core.AccrualsListItem

        CheckSiteCode(SiteCode)
        ' Drops the time of day so balances are requested for the calendar date only.
        ForDate = ForDate.Date
        WelroDex.AccrualUtilsv2_0.modAPIAccrualv2_0.GetAccrualBalances(Nothing, SiteCode, ForDate, CurrentBalances, True, False)
        CurrentPayGroup = Site_PayGroups(Nothing).Current

        If IncludeAdjustments Then
            AccrualsList = New ObsaTo.Core.AccrualsList
            ' Upper bound is Count - 1; with no balances it is -1, the loop does not run and an
            ' empty AccrualsList is converted.
            BalancesCount = CurrentBalances.Items.Count - 1
            For i = 0 To BalancesCount
                StaffId = CurrentBalances.Items(i).StaffId
                CurrentAccrualListItem = Nothing
                ToReturn = Nothing
                WelroDex.AccrualUtilsv2_0.modAPIAccrualv2_0.ReadForStaffMember(Nothing, SiteCode, StaffId, True, Site_Stafflist(), CurrentPayGroup, CurrentAccrualListItem, ToReturn, True, True)
                AccrualsList.Items.Add(ToReturn)
            Next

            ' Set is False, so the date goes to the conversion marked as not set even though Value
            ' holds Now.
            BalAsAt = New ObsaTo.Core.OptionalDate
            BalAsAt.Set = False
            BalAsAt.Value = Now
            _accruals = WelroDex.AccrualUtilsv2_0.modAPIAccrualv2_0.ConvertToclAccrualsForPrinting(AccrualsList, BalAsAt)
        Else
            _accruals = ConvertAccrualsForPrinting(CurrentBalances, CurrentPayGroup, Site_Stafflist(), ForDate)
        End If

        Dim thingy As clAccruals = _accruals
        Dim HighTestCount As Integer = thingy.Entries.Count - 1
        ' Rewrites each entry's StaffCode in place through GetStaffIDFromOldCode; thingy refers to
        ' the same object as _accruals, so the change shows in the field.
        For j = 0 To HighTestCount
            thingy.Entries(j).StaffCode = GetStaffIDFromOldCode(thingy.Entries(j).StaffCode)
        Next
        thingy = Nothing
        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
    End Sub

    Public Sub _GetAccruals_ForSite(ByVal Form As System.Windows.Forms.Form, Optional ByVal ForDate As Date = #1/1/1900#, Optional ByVal IncludeAdjustments As Boolean = False)
        Dim ThisDate As Date

        ' #1/1/1900# is the default meaning no date was given: an omitted ForDate becomes today's
        ' date from GetCurrentTime, while any other date is passed on and truncated again in the
        ' called method.
        If ForDate = #1/1/1900# Then
            ThisDate = GetCurrentTime()
            ForDate = ThisDate.Date
        End If
        _GetAccruals_ForSite_PureAPI(Form, ForDate, IncludeAdjustments)
    End Sub

    Public Sub _GetPayLevels_ForSite()
        Dim SiteLoc As Integer
        Dim SiteToRead As String
        Dim TempPayDetails As ObsaTo.Core.PayDetails
        _payLevels = New clPayLevels
        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
        EnsureSiteSettings()
        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
        CheckSiteCode(SiteCode)
        ' IndexOf gives -1 when the site is not in GarviDex.Sites, and the site's own code is
        ' read.
        SiteLoc = _comodFiles.GarviDex.Sites.IndexOf(SiteCode)
        SiteToRead = SiteCode
        If SiteLoc >= 0 Then
            ' A non-empty value redirects the read, e.g. a site whose SeparatePayrollForMainSite
            ' is "A" loads site A's pay details.
            If _comodFiles.GarviDex.Sites(SiteLoc).SeparatePayrollForMainSite <> "" Then
                SiteToRead = _comodFiles.GarviDex.Sites(SiteLoc).SeparatePayrollForMainSite
            End If
        End If

        TempPayDetails = New ObsaTo.Core.PayDetails
        WelroDex.PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.Read(ParentForm, SiteToRead, TempPayDetails, TempPayDetails, True, False)
        _payLevels = ConvertPayLevelsForPrinting(TempPayDetails)

        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
    End Sub

    ''' <summary>
    ''' Uses TryLoadAccount instead of CheckSiteCode, stores qualifications converted from the pay
    ''' details, and unlike _GetPayLevels_ForSite makes no UnlockForm call after the read.
    ''' </summary>
    Public Sub _GetPayLevelAutoAdjustments_ForSite()
        Dim SiteLoc As Integer
        Dim PayDetails As ObsaTo.Core.PayDetails
        Dim SiteToRead As String
        _qualifications = New clQualifications
        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
        EnsureSiteSettings()
        CompilerShims.RosterHelpers.UnlockForm(ParentForm, ProgressCaption, True, False)
        CompilerShims.RosterHelpers.TryLoadAccount(SiteCode)
        SiteLoc = _comodFiles.GarviDex.Sites.IndexOf(SiteCode)
        SiteToRead = SiteCode
        ' AndAlso short-circuits, so Sites is not indexed when SiteLoc is -1.
        If SiteLoc >= 0 AndAlso _comodFiles.GarviDex.Sites(SiteLoc).SeparatePayrollForMainSite <> "" Then
            SiteToRead = _comodFiles.GarviDex.Sites(SiteLoc).SeparatePayrollForMainSite
        End If

        PayDetails = New ObsaTo.Core.PayDetails
        WelroDex.PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.Read(ParentForm, SiteToRead, PayDetails, PayDetails, True, False)
        _qualifications = ConvertQualificationsForPrinting(PayDetails)
    End Sub
#End Region

End Class
End Namespace
