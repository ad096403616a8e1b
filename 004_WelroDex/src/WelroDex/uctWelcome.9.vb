' Keeps the welcome control's leave and availability buttons in step with pending requests, and
' stops mouse-wheel scrolling on the control. On each timer tick that passes the time check, both
' buttons go back to a plain look. If the Sportal site record is live, each button gets the
' new-item image and a longer tooltip when its requests are pending.
Imports WelroDex.SolriNia
Imports WelroDex.modControls

Namespace WelroDex
Partial Friend Class uctWelcome
    Inherits System.Windows.Forms.UserControl

    Private Sub SportalTimerCheck_Tick(ByVal sender As Object, ByVal e As EventArgs)
        If CInt(DateDiff(DateInterval.Minute, LastSportalCheck, Now)) >= MinutesDelay Or Not (SportalTimerCheck.Interval = 60000) Or Debugger.IsAttached Then
            SportalTimerCheck.Enabled = False
            SportalTimerCheck.Interval = 600000
            ' Clearing first means a marker from an earlier tick disappears when nothing is
            ' pending.
            LeaveButton.Image = Nothing
            AvailabilityButton.Image = Nothing
            LeaveButton.ImageAlign = ContentAlignment.TopLeft
            AvailabilityButton.ImageAlign = ContentAlignment.TopLeft
            LeaveButton.TextAlign = ContentAlignment.MiddleCenter
            AvailabilityButton.TextAlign = ContentAlignment.MiddleCenter
            uctwelcome_tooltip.SetToolTip(LeaveButton, StringResources2.StringTable.GetMessageText(1012712))
            uctwelcome_tooltip.SetToolTip(AvailabilityButton, StringResources2.StringTable.GetMessageText(1012814))
            Dim sel_site As cls_WlCustomerSitesList = modSportal.GetSportalSiteRec(GetSiteCodeForSportal())
            If sel_site.SiteIsLive = StringResources2.StringTable.GetMessageText(12138) Then
                Dim requestType As Integer = 3
                ' The combined leave form queries request type 3; otherwise leave alone is type 1.
                If Not _comodFiles.SiteSettings.UseCombinedLeaveForm Then requestType = 1
                'LEAVE
                If RequestsPending(requestType, CBool(sel_site.LeaveBookingEnabled), GetAllowAvailability(sel_site) = StringResources2.StringTable.GetMessageText(12138)) Then
                    LeaveButton.Image = pbNewimg.Image
                    ' The tooltip joins three messages, with the middle one chosen by the
                    ' combined-form setting.
                    uctwelcome_tooltip.SetToolTip(LeaveButton, StringResources2.StringTable.GetMessageText(1012932) &
                        If(_comodFiles.SiteSettings.UseCombinedLeaveForm, StringResources2.StringTable.GetMessageText(1012966), StringResources2.StringTable.GetMessageText(4832)) &
                        StringResources2.StringTable.GetMessageText(1013002))
                    LeaveButton.TextAlign = ContentAlignment.BottomCenter
                End If
                'Availability
                If RequestsPending(eRequestsTypes.AvailabilityRequests, CBool(GetLeaveBookingEnabled(sel_site)), GetAllowAvailability(sel_site) = StringResources2.StringTable.GetMessageText(12138)) Then
                    AvailabilityButton.Image = pbNewimg.Image
                    uctwelcome_tooltip.SetToolTip(AvailabilityButton, StringResources2.StringTable.GetMessageText(1013066))
                    AvailabilityButton.TextAlign = ContentAlignment.BottomCenter
                End If
                SportalTimerCheck.Enabled = True
            End If
            ' Stamped even when the site is not live, which restarts the MinutesDelay count.
            LastSportalCheck = Now
        End If
    End Sub

    Private Sub UCTWelcomeSwitchSites_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' DirectCast throws if the arguments are not HandledMouseEventArgs; setting Handled stops
        ' the default wheel scroll.
        DirectCast(e, HandledMouseEventArgs).Handled = True
    End Sub

End Class
End Namespace
