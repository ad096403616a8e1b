Namespace WelroDex
Partial Public Class frmNewLookMain

    ''' <summary>
    ''' Which main view the window shows. Alerts is 2 and RosterEdit 3, as the numbered copy of the
    ''' closing checks expects.
    ''' </summary>
    Private Enum ViewMode
        Rosters = 0
        Roster = 1
        Alerts = 2
        RosterEdit = 3
        Dashboard
        Payroll
        Timesheets
        Timesheet
        Staff
        Reports
        ClockTimes
        Departments
        Options
        PayrollBureau
    End Enum

    ''' <summary>
    ''' What the current view has loaded. The menus and their detail pages come first, each run of
    ''' details consecutive (Case ranges step back from a detail to its menu): Home 0, roster menu 1,
    ''' staff menu 2, home details 3-6, roster details 7-9, staff details 10-12, manager menu 13.
    ''' </summary>
    Private Enum AlertLoadState
        Home = 0
        RosterMenu = 1
        StaffMenu = 2
        HomeDetail1 = 3
        HomeDetail2 = 4
        HomeDetail3 = 5
        HomeDetail4 = 6
        RosterDetail1 = 7
        RosterDetail2 = 8
        RosterDetail3 = 9
        StaffDetail1 = 10
        StaffDetail2 = 11
        StaffDetail3 = 12
        ManagerMenu = 13
        NotLoaded
        None
        Loading = 1
        Loaded
        Cancelled
        AllAlerts
        OpenAlerts
        ClosedAlerts
        ArchivedAlerts
        RosterAll
        RosterPending
        RosterApproved
        RosterRejected
        LeaveAll
        LeavePending
        LeaveRejected
        TimesheetAll
        TimesheetPending
        TimesheetRejected
        RosterList
        TemplateList
        RotationList
        LeaveTemplates
        DateRoster
        TemplateRoster
        RotatingRoster
        Roster
        MyRoster
        PeriodRoster
        Budget
        MyBudget
        PeriodBudget
        Chart
        Sales
        MySales
        PeriodSales
    End Enum

    ''' <summary>
    ''' The state of the roster editor or timesheet view; Normal (0) is the state others go back to.
    ''' </summary>
    Private Enum DisplayState
        Normal = 0
        None = 0
        Loading = 1
        Idle
        List
        Detail
    End Enum

End Class
End Namespace
