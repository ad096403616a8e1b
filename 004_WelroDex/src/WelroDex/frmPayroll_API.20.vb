' Holds the shift-sorting helper and the per-site payroll record used by the payroll form.
' ShiftSorter.Add wraps a site, its main site, a date and an index into a ShiftEntry and appends
' it to Entries. The main PayrollItem constructor stores the site's connection details, then may
' redirect the Main* connection fields to another site found in GarviDex.Sites by name.
Option Explicit On
Option Infer Off

Imports ObsaTo

Namespace WelroDex
Partial Public Class frmPayroll_API
    Inherits System.Windows.Forms.Form

    Partial Private Class ShiftSorter
        ''' <summary>
        ''' Site goes into PrimarySite and MainSite into SecondarySite, each passed through Clone
        ''' first; MainSiteIsSame is kept as IsApproved and StoreListIndex as SortKey.
        ''' </summary>
        Public Sub Add(ByVal Site As clGarviDexSettings.clSite, ByVal MainSite As clGarviDexSettings.clSite, ByVal StartDate As Date, ByVal MainSiteIsSame As Boolean, ByVal StoreListIndex As Integer)
            Dim obj As New ShiftEntry
            obj.PrimarySite = Clone(Of clGarviDexSettings.clSite)(Site)
            obj.SecondarySite = Clone(Of clGarviDexSettings.clSite)(MainSite)
            obj.ShiftDate = StartDate
            obj.IsApproved = MainSiteIsSame
            obj.SortKey = StoreListIndex
            Entries.Add(obj)
        End Sub
        ''' <summary>
        ''' Add appends here, so this list must hold a List instance before the first Add call.
        ''' </summary>
        Public Entries As List(Of ShiftEntry)
    End Class


    ''' <summary>
    ''' The Serializable attribute lets .NET runtime serialization write out every public field
    ''' below.
    ''' </summary>
    <Serializable()> _
    Public Class PayrollItem
        Public FullSiteName As String
        Public SiteName As String
        Public PayGroupBatchName As String
        Public Server As String
        Public Password As String
        Public TimesheetOrig As ObsaTo.Core.Timesheet
        Public TimesheetToUpdate As ObsaTo.Core.Timesheet
        Public StartDate As Date
        Public Success As Boolean
        Public IsWeekly As Boolean
        Public NonPayrollShifts As ObsaTo.Core.Timesheet.DayList
        Public CompanyFile As String
        Public MYOBAdvanced As clGlobalSettings.MyobSettings.clMYOBAdvanced
        Public MYOBJobNumber As String
        Public TABSLocationID As String
        ''' <summary>
        ''' Name of the site whose connection details fill the Main* fields; an empty value keeps
        ''' the item's own site as its main site.
        ''' </summary>
        Public SeparatePayrollForMainSite As String
        Public OverrideStartingWeekDayIndexPlusOne As Integer
        Public ReallocatedHours As Boolean
        Public MainServer As String
        Public MainSiteName As String
        Public MainPassword As String
        Public DeptsControlledCentrally As Boolean
        Public Depts As clGarviDexSettings.clDepartments
        Public RolesControlledCentrally As Boolean
        Public Roles As clSiteSettings.clAllowances
        ' specific site parameters
        Public customisedAward As ObsaTo.Core.CustomisedAward

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Copies every argument into its field, including server and password, before any lookup
        ''' runs.
        ''' </summary>
        Public Sub New(ByVal Server As String, ByVal Password As String, CompanyFile As String, ByVal MYOBAdvanced As clGlobalSettings.MyobSettings.clMYOBAdvanced, ByVal OrigTimesheet As ObsaTo.Core.Timesheet, ByVal TimesheetToUpdate As ObsaTo.Core.Timesheet, ByVal SiteName As String, ByVal FullSiteName As String, StartDate As Date, ByVal IsWeekly As Boolean, ByVal PayGroupBatchName As String, ByVal MYOBJobNumber As String, ByVal TABSLocationID As String, ByVal SeparatePayrollForMainSite As String, ByVal siteCustomisedAward As ObsaTo.Core.CustomisedAward)
            Me.CompanyFile = CompanyFile
            Me.MYOBAdvanced = MYOBAdvanced
            Me.FullSiteName = FullSiteName
            Me.SiteName = SiteName
            Me.PayGroupBatchName = PayGroupBatchName
            Me.TimesheetOrig = OrigTimesheet
            Me.TimesheetToUpdate = TimesheetToUpdate
            Me.StartDate = StartDate
            Me.IsWeekly = IsWeekly
            Me.MYOBJobNumber = MYOBJobNumber
            Me.TABSLocationID = TABSLocationID
            Me.SeparatePayrollForMainSite = SeparatePayrollForMainSite
            ' The Main* fields start as this site's own details, so they stay that way when no
            ' main-site name is given or no site matches.
            MainServer = Server
            MainSiteName = SiteName
            MainPassword = Password
            Me.Server = Server
            Me.SiteName = SiteName
            Me.Password = Password
            Me.customisedAward = siteCustomisedAward

            ' In Visual Basic, Nothing compares equal to String.Empty, so a Nothing name also
            ' skips the search.
            If SeparatePayrollForMainSite <> String.Empty Then
                ' find main site
                For I As Integer = 0 To GarviDex.Sites.Count - 1
                    Dim site As clGarviDexSettings.clSite = GarviDex.Sites(I)
                    ' Only an exact SiteName match counts. For example, with names A, B, B, the
                    ' first B supplies the main details.
                    If site.SiteName = SeparatePayrollForMainSite Then
                        MainServer = site.Server
                        MainSiteName = site.SiteName
                        MainPassword = site.Password
                        ' Exit Sub ends the search at the first match. This is safe because every
                        ' other field was set before the loop.
                        Exit Sub
                    End If
                    site = Nothing
                Next
            End If
        End Sub

    End Class


End Class
End Namespace
