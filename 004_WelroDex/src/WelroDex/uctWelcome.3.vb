' Shows whether the helpdesk is open by checking the current weekday and hour in a time zone named
' in the string table, and lets callers move the main scroll bar.
Namespace WelroDex
Partial Friend Class uctWelcome
    Inherits System.Windows.Forms.UserControl

    Public Sub SetScrollBarValue(ByVal ToValue As Integer)
        ' ToValue must lie within the scroll bar's Minimum and Maximum, or ScrollBar.Value throws
        ' ArgumentOutOfRangeException.
        vsbMain.Value = ToValue
    End Sub

    Public Sub UpdateHelpdeskOpen()

        Dim NewTimeZone As TimeZoneInfo
        ' FindSystemTimeZoneById throws if this machine has no time zone with that id.
        NewTimeZone = TimeZoneInfo.FindSystemTimeZoneById(StringResources2.StringTable.GetMessageText(41074))

        Dim dtCurrentTimeAtNewZone As DateTime = TimeZoneInfo.ConvertTime(DateTime.Now, NewTimeZone)
        Dim eDayOfWeek As DayOfWeek = dtCurrentTimeAtNewZone.DayOfWeek

        If eDayOfWeek = DayOfWeek.Sunday Then
            picHelpdesk.Image = picClosed.Image
            lblPubHols.Visible = False
            Exit Sub
        End If

        If eDayOfWeek <> DayOfWeek.Saturday Then
            ' Only hours 8 through 17, Monday to Friday, count as open: 17:59 is open and 18:00 is
            ' closed.
            If dtCurrentTimeAtNewZone.Hour >= 8 Then
                If dtCurrentTimeAtNewZone.Hour < 18 Then
                    picHelpdesk.Image = picOpen.Image
                    lblPubHols.Visible = True
                    Exit Sub
                End If
            End If

            picHelpdesk.Image = picClosed.Image
            lblPubHols.Visible = False
            Exit Sub
        End If

        ' Only Saturday reaches this point.
        picHelpdesk.Image = picClosed.Image
        lblPubHols.Visible = False

    End Sub

End Class
End Namespace
