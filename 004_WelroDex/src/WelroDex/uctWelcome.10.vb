' Declares delegate types nested in the welcome user control, each named for a click action; all
' but three take no arguments.
Namespace WelroDex
Partial Class uctWelcome
    Inherits System.Windows.Forms.UserControl

    Public Delegate Sub AvailabilityClickedHandler()
    Public Delegate Sub LeaveClickedHandler()
    Public Delegate Sub AuditLogClickedHandler()
    Public Delegate Sub AdminClickedHandler()
    ''' <summary>
    ''' Handlers of this type receive the roster's start date as a DateTime.
    ''' </summary>
    Public Delegate Sub OpenRosterClickedHandler(StartDate As DateTime)
    ''' <summary>
    ''' The week number arrives as a plain Integer, and the delegate puts no limit on its range.
    ''' </summary>
    Public Delegate Sub RotatingRosterClickedHandler(WeekNo As Integer)
    Public Delegate Sub ChangeLogClickedHandler()
    ''' <summary>
    ''' The chosen template is passed only as a string.
    ''' </summary>
    Public Delegate Sub TemplateClickedHandler(Template As String)
    Public Delegate Sub AlertClickedHandler()
    Public Delegate Sub NewRosterClickedHandler()
    Public Delegate Sub ExitClickedHandler()
    Public Delegate Sub SwitchSitesClickedHandler()
    Public Delegate Sub SetupClickedHandler()
    Public Delegate Sub NewLookThemeClickedHandler()
    Public Delegate Sub ChangeThemeClickedHandler()

End Class
End Namespace
