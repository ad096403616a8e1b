' A help-desk panel control that shows support phone numbers, the help desk's open or closed
' status, and a row of picture-box links. On load, the portal icon is shown only when modSportal
' reports the site portal live, and then Setup fills the phone labels from the machine's time
' zone. ShowHDState works out the status from the current Eastern time and is not called anywhere
' in this class. The six picture boxes share one hover pair and one click handler, which picks its
' link by the sender's name.
Namespace WelroDex
Public Class ucthd3

    Dim tmr1 As New Timer
    Private sValues1() As String
    Private sValues2() As String

    ''' <summary>
    ''' Returns the header Label control itself, so callers can restyle it directly; the setter
    ''' replaces the field reference.
    ''' </summary>
    Public Property HeaderText As Label
        Get
            Return lblHeader
        End Get
        Set(ByVal value As Label)
            lblHeader = value
        End Set
    End Property

    Private Sub ucthd3_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        pbstaffportal.Visible = modSportal.SitePortalIsLive(modSportal.SiteCodeForSportal)
        Setup()
    End Sub

    Public Sub Setup()
        'Capability to rebrand the control
        Dim sBrand As String
        tmr1.Interval = 10000
        tmr1.Enabled = False
        ' The standard name is lower-cased before matching, so differences in case don't matter;
        ' any name not listed falls to Case Else, which sets both numbers.
        sBrand = TimeZone.CurrentTimeZone.StandardName.ToLower
        Select Case sBrand
            Case "eastern standard time"
                lblno1.Text = "555-0100101"
                ' Zones with a single number hide the second label; Setup never makes it visible
                ' again.
                lblno2.Visible = False
            Case "east africa time"
                lblno1.Text = "555-0100102"
                lblno2.Visible = False
            Case "eastern european time"
                lblno1.Text = "555-0100102"
                lblno2.Visible = False
            Case "south africa standard time"
                lblno1.Text = "555-0100103"
                lblno2.Visible = False
            Case "india standard time"
                lblno1.Text = "555-0100104"
                lblno2.Text = "555-0100105"
            Case "middle east standard time"
                lblno1.Text = "555-0100106"
                lblno2.Visible = False
            Case "other standard time"
                lblno1.Text = "555-0100107"
                lblno2.Text = "555-0100108"
            Case Else
                lblno1.Text = "555-0100109"
                lblno2.Text = "555-0100102"
        End Select
    End Sub

    Public Sub ShowHDState()
        Dim oDt As Date
        Dim tzInfo As TimeZoneInfo
        Dim sHDstate As String
        Dim DayOfTheWeek As DayOfWeek

        ' Status is always judged in Eastern time, whatever the machine's zone;
        ' FindSystemTimeZoneById throws if that zone id is absent.
        tzInfo = TimeZoneInfo.FindSystemTimeZoneById("Eastern Standard Time")
        oDt = TimeZoneInfo.ConvertTime(Now, tzInfo)
        sHDstate = "Open"
        DayOfTheWeek = oDt.DayOfWeek
        Select Case DayOfTheWeek
            ' Zero equals DayOfWeek.Sunday, so this case covers the whole weekend.
            Case 0, DayOfWeek.Saturday
                'weekend
                sHDstate = "Closed"
                lblPubHols.Visible = False
            Case Else
                Select Case oDt.Hour
                    ' Weekdays are open from 8:00 to 17:59; for example, 17:59 gives Hour 17
                    ' (open), while 18:00 and 7:30 give closed.
                    Case Is < 8, Is >= 18
                        sHDstate = "Closed"
                        lblPubHols.Visible = False
                    Case Else
                        sHDstate = "Open"
                        ' The public-holidays label shows only while the desk is open.
                        lblPubHols.Visible = True
                End Select
        End Select

        lblHDStatus.Text = "The Help Desk is now " & sHDstate
    End Sub

    Private Sub tmrStatusTick(sender As Object, e As EventArgs) Handles tmrStatus.Tick
        ' The timer switches itself off on its first tick, so each enable yields a single tick.
        tmrStatus.Enabled = False
    End Sub

    Private Sub pbCal_MouseEnter(sender As Object, e As EventArgs) Handles pbfb.MouseEnter, pbpweb.MouseEnter, pbemail.MouseEnter, pbstaffportal.MouseEnter, pbgoogleplay.MouseEnter, pbapple.MouseEnter
        ' The sender is typed Object, so BackColor is resolved late-bound at run time on whichever
        ' picture box raised the event.
        sender.BackColor = Color.GreenYellow
        Me.Cursor = AppSettings.ControlHelpers.GetHandCursor()
    End Sub

    Private Sub pbCal_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbfb.MouseLeave, pbpweb.MouseLeave, pbemail.MouseLeave, pbstaffportal.MouseLeave, pbgoogleplay.MouseLeave, pbapple.MouseLeave
        sender.BackColor = Color.Transparent
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub pbFB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbfb.Click, pbpweb.Click, pbemail.Click, pbstaffportal.Click, pbgoogleplay.Click, pbapple.Click
        Dim sFB As String
        ' The handler branches on the sender's lower-cased control name; the last two cases read
        ' the names from the controls themselves, which gives the same comparison.
        sFB = sender.Name.ToString.ToLower
        Select Case sFB
            Case "pbpweb"
                Try
                    ' Process.Start passes the URL or mailto link to the shell's default handler.
                    Process.Start("http://www.vendor.example")
                Catch ex As Exception

                End Try
            Case "pbemail"
                Try
                    Process.Start("mailto:support@vendor.example")
                Catch ex As Exception

                End Try
            Case "pbfb"
                Try
                    Process.Start("https://www.facebook.com/groups/000000000000000/")
                Catch ex As Exception

                End Try
            Case "pbstaffportal"
                Try
                    Process.Start("https://portal.vendor.example/")
                Catch ex As Exception

                End Try
            Case pbgoogleplay.Name.ToLower
                Try
                    Process.Start("https://play.google.com/store/apps/details?id=com.example.staffapp")
                Catch ex As Exception

                End Try
            Case pbapple.Name.ToLower
                Try
                    Process.Start("https://itunes.apple.com/us/app/staff-app/id0000000000?mt=8")
                Catch ex As Exception

                End Try
        End Select
    End Sub

End Class
End Namespace
