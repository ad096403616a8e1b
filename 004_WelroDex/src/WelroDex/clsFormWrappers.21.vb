Namespace WelroDex
Partial Public Class clsFormWrappers

    ' Helpers the report wrappers below share (nested classes reach them unqualified).

    Friend Shared Function GetActivePayGroups(ByVal payGroups As ObsaTo.Core.PayGroups, ByVal atDate As Date) As Object
        Return PayGroupUtilsv2_0.modAPIPayGroupv2_0.ActiveAt(payGroups, atDate)
    End Function

    Friend Shared Function GetSitePayGroups(ByVal siteFiles As Object, ByVal ownerForm As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).Site_PayGroups(DirectCast(ownerForm, Form))
    End Function

    Friend Shared Function CloneAccessSettings(ByVal access As Object) As Object
        Return _comodMain.Clone(access)
    End Function

    Friend Shared Function GetSitePubHols(ByVal siteFiles As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).Site_PubHols_V1()
    End Function

    Friend Shared Function AdjustDummySitesFromCentralised(ByVal siteFiles As Object, ByVal timesheet As Object) As Object
        Return DirectCast(siteFiles, clsSiteFiles).AdjustForDummysites_FromCentralised(timesheet)
    End Function

    ''' <summary>Whether the signed-in user's access to the site's departments is restricted.</summary>
    Friend Shared Function HasDepartmentRestriction(ByVal siteFiles As Object) As Boolean
        Return DirectCast(siteFiles, clsSiteFiles).RestrictDepartments()
    End Function

    Friend Shared Function ToSystemType(ByVal handle As RuntimeTypeHandle) As Type
        Return Type.GetTypeFromHandle(handle)
    End Function

    Partial Public Class frmRGEntitlements

        ''' <summary>Loads the site's account (server and login) before its lists are read.</summary>
        Private Shared Function IsValidSiteCode(ByVal siteCode As String) As Boolean
            Return CompilerShims.RosterHelpers.TryLoadAccount(siteCode)
        End Function

        Friend Shared Function GetDobCheckBox(ByVal target As Object) As Object
            Return DirectCast(target, frmRGEntitlements).DobGroupCheck
        End Function

        ''' <summary>Whether the staff member belongs in the list for the site (IsStaffEligible).</summary>
        Friend Shared Function BuildStaffRow(ByVal settings As Object, ByVal staff As Object, ByVal siteCode As Object, ByVal restrictToMainSite As Boolean, ByVal includeSubSites As Boolean) As Boolean
            Return IsStaffEligible(settings, staff, siteCode, restrictToMainSite, includeSubSites)
        End Function
    End Class

    Partial Public Class frmRGHourlyStaffCosts

        ' The base form's controls under the names this report gives them.
        Private ReadOnly Property gbRostered As GroupBox
            Get
                Return gb
            End Get
        End Property

        Private ReadOnly Property tbRGPeriodSel As C1.Win.C1Command.C1DockingTabPage
            Get
                Return tpShowNames
            End Get
        End Property

        Private ReadOnly Property chkSplitDept As CheckBox
            Get
                Return chkShowSplitDept
            End Get
        End Property

        Friend Shared Function GetCustomisedAward(ByVal siteFiles As Object, ByVal ownerForm As Object) As Object
            Return DirectCast(siteFiles, clsSiteFiles).Site_CustomisedAward(DirectCast(ownerForm, Form))
        End Function

        ''' <summary>True for a site code with text (the sites list never holds a blank one).</summary>
        Friend Shared Function ValidateString(ByVal text As String) As Boolean
            Return Not String.IsNullOrEmpty(text)
        End Function
    End Class

    Partial Public Class frmRGAvgHourlyStaffCosts

        Friend Shared Function GetGroupName(ByVal target As Object) As Object
            Return DirectCast(target, frmRGAvgHourlyStaffCosts).gbname
        End Function

        Friend Shared Function GetReportItemValue(ByVal index As CompilerShims.RosterHelpers.ListIndex) As Object
            Return CompilerShims.RosterHelpers.GetListItemText(index)
        End Function

        ''' <summary>
        ''' True for a site code with text (the sites list never holds a blank one). The name reads
        ''' the other way round, but both callers go on to load that site's files, which a blank
        ''' code has none of; clsFormWrappers.12's ValidateString makes the same test there.
        ''' </summary>
        Friend Shared Function IsBlankText(ByVal text As String) As Boolean
            Return Not String.IsNullOrEmpty(text)
        End Function
    End Class

    Partial Public Class frmRGHourlystaffCounts

        ''' <summary>The base form's times/hours box, hidden in favour of the staff counts box.</summary>
        Private ReadOnly Property GBStaffSel As GroupBox
            Get
                Return gb
            End Get
        End Property
    End Class

    Partial Public Class frmRGClockOnDepartmentandRoleMobileOnly

        ''' <summary>The base form's data source options (roster, clock times, paid splits).</summary>
        Private ReadOnly Property gbOptions As GroupBox
            Get
                Return GroupBox1
            End Get
        End Property
    End Class

End Class
End Namespace
