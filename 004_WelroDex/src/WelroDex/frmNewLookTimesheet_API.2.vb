' Builds the timesheet form. The constructor sets up double-buffered panels, restores the
' end-of-day filter choice and the clock-flip setting from LocOpts, hides costs unless the user
' may see financials, and applies roster tab sizing and rebranding when those are enabled.
' Shadowed members forward INewLookTimesheet calls to the base Form, so callers holding only the
' interface can close, reparent, dock and show it.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Schedule

Imports ObsaTo.Core
Imports MemCompressor
Imports ColorImaging

Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm, INewLookTimesheet

    Public Sub New(Departments As List(Of String))
        InitializeComponent()

        ' Clearing the maximum size lets the form grow without limit, for example when it is
        ' docked inside a parent control.
        MaximumSize = Size.Empty

        DoubleBuffered = True
        UiHelpers.EnableDoubleBuffering(pnlMain)
        modNewControls.DoubleBuffered(pnlTop).[Set]()
        modNewControls.DoubleBuffered(pnlMain).[Set]()
        modNewControls.DoubleBuffered(pnlBelowTop).[Set]()

        ' One radio button is checked for each of the three saved options; any other value leaves
        ' the buttons as the designer set them.
        Select Case LocOpts.Time.LastSelectedEndOfDayOption
            Case enmEndOfDayOpts.HIDE_MATCH_ROSTER
                nraOnlyShowExceptions.Checked = True
            Case enmEndOfDayOpts.HIDE_NO_PAY
                nraHideUnpaid.Checked = True
            Case enmEndOfDayOpts.SHOW_ALL
                nraShowAll.Checked = True
        End Select

        nbtLockDay.Visible = False

        AdjustmentCodes = Departments

        ReadLocOpts(Me, "", "")

        nckFlipTimes.Checked = LocOpts.Time.FlipClockTimes

        ' This is written back into the shared LocOpts, so the cost-hiding setting is recalculated
        ' from the current user's permission each time the form is built.
        LocOpts.Time.HideCosts = Not Access.Allowed(enumUserPerm.SEE_FINANCIALS)
        
        If LocOpts.Roster.NLRosterTabsOverride Then
            scrDays.SetFontSize(LocOpts.Roster.NlRosterTabFontSize)
            scrDays.SetButtonWidth(LocOpts.Roster.NLRosterTabWidth)
        End If

        If ENABLE_REBRAND Then
            UpdateBrandTheme()
        End If

    End Sub

    ''' <summary>
    ''' Shadows hides the base member. Calls made through the interface reach these wrappers, which
    ''' delegate to MyBase so the real Form behaviour runs.
    ''' </summary>
    Public Shadows Sub Close() Implements INewLookTimesheet.Close
        MyBase.Close()
    End Sub
    Public Shadows Property TopLevel As Boolean Implements INewLookTimesheet.TopLevel
        Get
            Return MyBase.TopLevel
        End Get
        Set
            MyBase.TopLevel = Value
        End Set
    End Property
    Public Shadows Property Parent As Control Implements INewLookTimesheet.Parent
        Get
            Return MyBase.Parent
        End Get
        Set
            MyBase.Parent = Value
        End Set
    End Property
    Public Shadows Property Dock As DockStyle Implements INewLookTimesheet.Dock
        Get
            Return MyBase.Dock
        End Get
        Set
            MyBase.Dock = Value
        End Set
    End Property
    Public Shadows Property Visible As Boolean Implements INewLookTimesheet.Visible
        Get
            Return MyBase.Visible
        End Get
        Set
            MyBase.Visible = Value
        End Set
    End Property

    Private AdjustmentCodes As New List(Of String)
    Private IsModified As Boolean = False

    ''' <summary>
    ''' _timesheet and _originalTimesheet start as two separate new instances, so neither is Nothing
    ''' before any data is loaded.
    ''' </summary>
    Dim _timesheet As Timesheet = New Timesheet
    Dim _originalTimesheet As Timesheet = New Timesheet
    Dim EmptyColumnIndexes As List(Of Integer) = New List(Of Integer)
    Dim StaffItems As SortedList(Of String, StaffListItem) = New SortedList(Of String, StaffListItem)

    Private _includeAdjustments As Boolean = False

    Private MinHoursWarningUsers As List(Of String) = (New String() {"", "", "", ""}).ToList()

End Class
End Namespace
