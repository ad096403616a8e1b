' Implements a Windows Forms timesheet screen that callers can drive through the two implemented
' interfaces. The constructor sets up double buffering on the form and its panels, checks the
' end-of-day filter radio button matching the saved option, and loads the local options before
' applying permission and tab-size settings. The interface's Close, TopLevel, Parent, Dock and
' Visible members pass straight through to the base Form, so the form can be embedded in another
' control as well as shown on its own.
Namespace WelroDex
Partial Public Class frmNewLookTimesheet_API_Faster
  Inherits System.Windows.Forms.Form
  Implements _comodMain.iSubmitTimesheetForm
  Implements frmNewLookTimesheet_API.INewLookTimesheet

  Public Event NeedsClose As frmNewLookTimesheet_API.INewLookTimesheet.NeedsCloseEventHandler Implements frmNewLookTimesheet_API.INewLookTimesheet.NeedsClose

  ''' <summary>
  ''' The constructor replaces this empty list with the list it is given.
  ''' </summary>
  Private _departments As New List(Of String)
  Private _isDirty As Boolean = False

  Private _timesheet As New ObsaTo.Core.Timesheet
  Private _originalTimesheet As New ObsaTo.Core.Timesheet

  Private EmptyColumnIndexes As New List(Of Integer)

  Private _staffItems As New Generic.SortedList(Of String, ObsaTo.Core.StaffListItem)

  Private MinimumHoursWatchList As List(Of String) = (New String() {"Hiding Employees which haven't been submitted",
                                                                    "Hidding employees which have no rostered hours",
                                                                    "Hiding manually copied timesheets columns",
                                                                    "Hiding all of the empty columns"}).ToList()

  Public Sub New(ByVal Departments As List(Of String))
    MyBase.New()
    InitializeComponent()

    ' A size of (0,0) removes any maximum size set in the designer, so the form can be resized
    ' freely.
    Me.MaximumSize = Size.Empty

    'Hack to fix flickering
    Me.DoubleBuffered = True

    Call ColorImaging.UiHelpers.EnableDoubleBuffering(pnlMain)
    Call modNewControls.DoubleBuffered(pnlTop).Set()
    Call modNewControls.DoubleBuffered(pnlMain).Set()
    Call modNewControls.DoubleBuffered(pnlBelowTop).Set()

    ' If the saved option matches none of these cases, no radio button is checked here.
    Select Case LocOpts.Time.LastSelectedEndOfDayOption
      Case enmEndOfDayOpts.HIDE_MATCH_ROSTER
        nraOnlyShowExceptions.Checked = True
      Case enmEndOfDayOpts.HIDE_NO_PAY
        nraHideUnpaid.Checked = True
      Case enmEndOfDayOpts.SHOW_ALL
        nraShowAll.Checked = True
    End Select

    Me.nbtLockDay.Visible = False
    ' Moves Reset into the hidden Lock Day button's place so the button row has no gap.
    Me.nbtReset.Left = Me.nbtLockDay.Left

    _departments = Departments

    ReadLocOpts(Me, "", "")

    nckFlipTimes.Checked = LocOpts.Time.FlipClockTimes

    ' Runs after ReadLocOpts, so the user's financial permission decides HideCosts rather than any
    ' stored value.
    LocOpts.Time.HideCosts = Not Access.Allowed(enumUserPerm.SEE_FINANCIALS)

    ' Do this here instead of earlier so it doesn't overwrite the saved file options.
    If LocOpts.Roster.NLRosterTabsOverride = True Then
      scrDays.SetFontSize(LocOpts.Roster.NlRosterTabFontSize)
      scrDays.SetButtonWidth(LocOpts.Roster.NLRosterTabWidth)
    End If

    If modRebrand.ENABLE_REBRAND Then UpdateBrandTheme()
  End Sub

  ''' <summary>
  ''' Forwards the interface's Close to Form.Close, so closing through the interface behaves exactly
  ''' like closing the form directly.
  ''' </summary>
  Public Overloads Sub Close() Implements frmNewLookTimesheet_API.INewLookTimesheet.Close
    MyBase.Close()
  End Sub


  ''' <summary>
  ''' Shadows lets this property implement the interface member while still reading and writing the
  ''' base Form's value.
  ''' </summary>
  Public Shadows Property TopLevel() As Boolean Implements frmNewLookTimesheet_API.INewLookTimesheet.TopLevel
    Get
      Return MyBase.TopLevel
    End Get
    Set(ByVal value As Boolean)
      MyBase.TopLevel = value
    End Set
  End Property

  Public Shadows Property Parent() As Windows.Forms.Control Implements frmNewLookTimesheet_API.INewLookTimesheet.Parent
    Get
      Return MyBase.Parent
    End Get
    Set(ByVal value As Windows.Forms.Control)
      MyBase.Parent = value
    End Set
  End Property

  Public Shadows Property Dock() As System.Windows.Forms.DockStyle Implements frmNewLookTimesheet_API.INewLookTimesheet.Dock
    Get
      Return MyBase.Dock
    End Get
    Set(ByVal value As System.Windows.Forms.DockStyle)
      MyBase.Dock = value
    End Set
  End Property

  Public Shadows Property Visible() As Boolean Implements frmNewLookTimesheet_API.INewLookTimesheet.Visible
    Get
      Return MyBase.Visible
    End Get
    Set(ByVal value As Boolean)
      MyBase.Visible = value
    End Set
  End Property

End Class
End Namespace
