' Lists audit targets of one audit type and opens an audit-log dialog for the chosen one. The type
' passed to the constructor fixes the title, what the Load handler puts into the list view
' nllvDates, and which branch ShowSelectedAudit takes. Roster mode lists template names followed
' by roster dates, timesheet mode lists week or fortnight ranges tagged with their start date, and
' staff mode lists names tagged with a staff code. Double-clicking and the Select button both call
' ShowSelectedAudit, which fetches the audit list from the matching API, turns each entry into a
' clAudit.Entry and shows frmAuditLog modally.
Namespace WelroDex
Public Class frmNewLookAuditSelection

    ''' <summary>
    ''' Set only by the parameterized constructor; the designer constructor leaves it at the enum's
    ''' default value, and Load and ShowSelectedAudit then branch on whatever member that is.
    ''' </summary>
    Private mAuditType As modEnums.enmAuditType

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal AuditType As modEnums.enmAuditType)

        InitializeComponent()

        MyClass.mAuditType = AuditType
        ' The default title is kept for ROSTER and for any type the Select Case does not match.
        Dim sTitle As String = "Audit Roster"
        Select Case AuditType
            Case modEnums.enmAuditType.TIMESHEETS
                sTitle = "Original Timesheets"
            Case modEnums.enmAuditType.STAFF
                sTitle = "List Of Awards"
        End Select
        Me.NewTitleBar1.Text = sTitle
    End Sub

    ''' <summary>
    ''' Fills nllvDates according to mAuditType; both handlers depend on the Text or Tag each branch
    ''' stores here.
    ''' </summary>
    Private Sub frmNewAuditSelection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Select Case MyClass.mAuditType
            Case modEnums.enmAuditType.ROSTER
                ' Templates are added before dates, and ShowSelectedAudit tells the two apart only
                ' by whether an item's text parses as a date.
                Dim ArrayTemplates As List(Of String) = App.RosterHelpers.GetTemplateNames(Me.Parent, True)
                For nCount As Integer = 0 To ArrayTemplates.Count - 1
                    Me.nllvDates.Items.Add(ArrayTemplates(nCount))
                Next

                ' Dates are added as plain text with no Tag, so the roster branch of
                ' ShowSelectedAudit parses the item text back into a date.
                Dim ArrayAuditDates As List(Of String) = _comodMain.GetRosterFileDates(Me.Parent, Date.MinValue, False, False, False, True, Cloud.Session.modSession.enumStatus.ALL, True, False, Nothing)
                For pbuf As Integer = 0 To ArrayAuditDates.Count - 1
                    Me.nllvDates.Items.Add(ArrayAuditDates(pbuf))
                Next

            Case modEnums.enmAuditType.TIMESHEETS
                Dim slist As New List(Of String)
                Dim tl As ObsaTo.Core.TimesheetList = Nothing
                ' tl is filled through the call; the loop below reads tl.Count straight after it.
                ' The user falls back to the session username when the current username is an
                ' empty string.
                TimesheetUtilsv2_0.modAPITimesheetv2_0.List(Me, If(App.RosterHelpers.CurrentUsername = "", Cloud.Session.modSession.Username, App.RosterHelpers.CurrentUsername), ObsaTo.Core.TimesheetType.ORIGINAL, tl, True)
                For pbuf As Integer = 0 To tl.Count - 1
                    ' The "yyyy-MM-dd" form makes plain string order match date order, so Sort
                    ' gives oldest first.
                    slist.Add(Format(tl(pbuf).StartDate, "yyyy-MM-dd"))
                Next
                slist.Sort()

                ' Walking the sorted list backwards adds the newest period first.
                For pbuf As Integer = slist.Count - 1 To 0 Step -1
                    Try
                        Dim sDate As DateTime = CDate(slist(pbuf))
                        ' The range end is the start plus 13 days when timesheets are fortnightly,
                        ' else plus 6, so a start on the 1st ends on the 14th or the 7th. Tag
                        ' keeps the start DateTime used by ShowSelectedAudit, and an entry that
                        ' throws here is silently skipped.
                        Me.nllvDates.Items.Add(Format(sDate, "dd MMM yyyy") & " - " & Format(sDate.AddDays(CDbl(IIf(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6))), "dd MMM yyyy")).Tag = sDate
                    Catch ex As Exception
                    End Try
                Next

                If Me.nllvDates.Items.Count > 0 Then
                    ' Preselecting the newest period lets Select work without a click.
                    Me.nllvDates.Items(0).Selected = True
                End If

            Case modEnums.enmAuditType.STAFF
                Dim myStaff As New ObsaTo.Core.StaffList()
                StaffUtilsv2_0.modAPIStaffv2_0.Read(Me, Cloud.Session.modSession.Username, False, False, False, Nothing, myStaff, True, False, False, False)
                If myStaff.Items.Count > 0 Then
                    For nCount As Integer = 0 To myStaff.Items.Count - 1
                        ' Tag holds the staff code, which ShowSelectedAudit converts with CLng.
                        Me.nllvDates.Items.Add(myStaff.Items(nCount).FirstName & " " & myStaff.Items(nCount).Surname).Tag = myStaff.Items(nCount).Code
                    Next
                    ' Sorting is by item text, so staff appear ordered by first name and then
                    ' surname.
                    Me.nllvDates.Sorting = SortOrder.Ascending
                    Me.nllvDates.Sort()
                End If

        End Select
    End Sub

    Private Sub nllvDates_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nllvDates.DoubleClick
        ShowSelectedAudit()
    End Sub

    Private Sub nbtDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbtDone.Click
        Me.Close()
    End Sub

    Private Sub nbtSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbtSelect.Click
        ShowSelectedAudit()
    End Sub

    ''' <summary>
    ''' Builds a clAudit for the selected item and shows it in frmAuditLog; each branch returns
    ''' after the dialog closes.
    ''' </summary>
    Private Sub ShowSelectedAudit()
        If Me.nllvDates.SelectedItems.Count > 0 Then

            Select Case MyClass.mAuditType
                Case modEnums.enmAuditType.ROSTER
                    Dim ca As New clAudit,
                        sDescr As String = ""
                    Dim RosterH As New clRoster()
                    Dim Roster As New SolriNia.Core.Roster()
                    Dim RosterF As New SolriNia.Core.Roster()
                    Dim RosterL As New ObsaTo.Core.Roster()
                    Dim RosterP As New ObsaTo.Core.Roster()
                    Dim sTemplate As String = ""
                    Dim SelectedDate As DateTime = Now
                    Dim bAudit As Boolean = True

                    Try
                        ' Items that parse as dates are read as dated rosters. Anything else (a
                        ' template name) throws here and is handled in the first catch.
                        SelectedDate = CDate(Me.nllvDates.SelectedItems(0).Text)
                        _comodSerialise.ReadRoster(Me, SelectedDate, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Roster, RosterF, RosterL, RosterP, RosterH, False, True, True, True, True, False)

                    Catch ex As Exception When Not IsDate(Me.nllvDates.SelectedItems(0).Text)
                        sTemplate = Me.nllvDates.SelectedItems(0).Text
                        _comodSerialise.ReadTemplate(Me, SelectedDate, sTemplate, App.RosterHelpers.CurrentStaff, _comodFiles.StaffAPI, Roster, RosterF, RosterL, RosterP, RosterH, False, True, True, True, True)
                        ' On the template path SelectedDate stays at Now, and bAudit False
                        ' switches both the audit source and the dialog title below.
                        bAudit = False
                    Catch ex As Exception
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
                        Return
                    End Try

                    Dim miA As ObsaTo.Core.AuditList = Nothing
                    Dim bGotAudit As Boolean = False
                    Select Case bAudit
                        Case True
                            ' miA is filled through the call and only read when GetAudit returns
                            ' True; on False the dialog opens with an empty audit.
                            bGotAudit = RosterUtilsv2_0.modAPIRosterv2_0.GetAudit(Me, Cloud.Session.modSession.Username, SelectedDate, miA, True)
                        Case Else
                            bGotAudit = RosterUtilsv2_0._Template.modAPITemplate.GetAudit(Me, Cloud.Session.modSession.Username, sTemplate, miA, True)
                    End Select

                    If bGotAudit Then
                        For ctr As Integer = 0 To miA.Items.Count - 1
                            Dim x As New clAudit.Entry
                            x.UTCDateTime = miA.Items(ctr).UTCDateTime
                            ' The stored description text is split into the entry's local user,
                            ' user name, user description and location.
                            _comodMain.DissembleAuditDescription(miA.Items(ctr).Description, x.LocalUser, x.UserName, x.UserDesc, x.Location)
                            ca.Entries.Add(x)
                        Next
                    End If

                    If bAudit Then
                        sDescr = "Audit Roster - " & SelectedDate.ToString("dd MMM yyyy")
                    Else
                        ' The template title shows the current department filter, not the template
                        ' name.
                        sDescr = "Audit Log : " & App.RosterHelpers.DepartmentFilter
                    End If

                    ' Using disposes the dialog once the modal call returns.
                    Using frm As New frmAuditLog(ca, sDescr)
                        frm.ShowDialog(Me)
                    End Using
                    Return

                Case modEnums.enmAuditType.TIMESHEETS
                    If Me.nllvDates.SelectedItems.Count > 0 Then
                        Dim Client As New clSubmitted
                        Dim TSdetail As New ObsaTo.Core.Timesheet
                        ' Reads the submitted timesheet for the start date held in Tag; its audit
                        ' becomes the base list that the API entries below are appended to.
                        _comodSerialise.ReadSubmittedOrTimesheet(Me, App.RosterHelpers.CurrentUsername, CDate(Me.nllvDates.SelectedItems(0).Tag), TSdetail, Client, True, True, False, False)
                        ' nNewAudit refers to Client.Audit, so entries added below go into the
                        ' audit read here rather than into a fresh list.
                        Dim nNewAudit As clAudit = Client.Audit

                        Dim miA As ObsaTo.Core.AuditList = Nothing
                        ' On False the dialog still opens, showing only the audit read from the
                        ' submitted timesheet.
                        If TimesheetUtilsv2_0.modAPITimesheetv2_0.GetAudit(Me, Cloud.Session.modSession.Username, CDate(Me.nllvDates.SelectedItems(0).Tag), miA, True) Then
                            For ctr As Integer = 0 To miA.Items.Count - 1
                                Dim nNewItem As New clAudit.Entry
                                nNewItem.UTCDateTime = miA.Items(ctr).UTCDateTime
                                _comodMain.DissembleAuditDescription(miA.Items(ctr).Description, nNewItem.LocalUser, nNewItem.UserName, nNewItem.UserDesc, nNewItem.Location)
                                nNewAudit.Entries.Add(nNewItem)
                            Next
                        End If

                        Using frm As New frmAuditLog(nNewAudit, "Original Timesheet - " & CDate(Me.nllvDates.SelectedItems(0).Tag).ToString("dd MMM yyyy"))
                            frm.ShowDialog(Me)
                        End Using
                    End If
                    Return

                Case modEnums.enmAuditType.STAFF
                    Dim nStaffAudit As New clAudit
                    Dim miA As ObsaTo.Core.AuditList = Nothing
                    ' The staff code from Tag picks whose audit is fetched.
                    If StaffUtilsv2_0.modAPIStaffv2_0.GetAudit(Me, Cloud.Session.modSession.Username, CLng(Me.nllvDates.SelectedItems(0).Tag), miA, True) Then
                        For ctr As Integer = 0 To miA.Items.Count - 1
                            Dim nItem As New clAudit.Entry
                            nItem.UTCDateTime = miA.Items(ctr).UTCDateTime
                            _comodMain.DissembleAuditDescription(miA.Items(ctr).Description, nItem.LocalUser, nItem.UserName, nItem.UserDesc, nItem.Location)
                            nStaffAudit.Entries.Add(nItem)
                        Next
                    End If

                    ' The title reuses the displayed staff name.
                    Using frm As New frmAuditLog(nStaffAudit, "List of Awards - " & Me.nllvDates.SelectedItems(0).Text)
                        frm.ShowDialog(Me)
                    End Using
                    Return

            End Select

        Else
            ' With nothing selected, staff mode asks for a staff member while the other modes
            ' report no audit history.
            Select Case MyClass.mAuditType
                Case modEnums.enmAuditType.STAFF
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No staff member selected.", MsgBoxStyle.OkOnly, Nothing)
                    Return
                Case Else
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No Audit History.", MsgBoxStyle.OkOnly, Nothing)
                    Return
            End Select
        End If

    End Sub


End Class
End Namespace
