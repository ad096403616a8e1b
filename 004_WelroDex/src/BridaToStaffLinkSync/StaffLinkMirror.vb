' Converts one site-staff link record into the API client's SiteStaffLink shape and sends it on,
' returning True or False and passing any failure text back through errorMessage. A new client is
' created on each call and routed by the shared testing flag and server setting. Each flag field
' becomes True only when it equals the text of message 12138. Any exception is caught and turned
' into False plus its text.
Namespace BridaToStaffLinkSync
    Friend Module StaffLinkMirror

        Public Function MirrorSiteStaffLink(ByVal siteStaffLink As WelroDex.cls_SiteStaffLink, ByRef errorMessage As String) As Boolean
            Dim result As Boolean
            Try
                Dim api As New ObsaTo.Core(StringTable.StringTable.GetMessageText(637264), StringTable.StringTable.GetMessageText(637348), 0, False, "")
                api.SetRoutingServer(_comodMain.gbTestingMode, _comodMain.gsApiServer)
                With siteStaffLink
                    Dim link As New ObsaTo.Core.SiteStaffLink()
                    link.SiteCode = .LinkedSiteCode
                    link.StaffCode = .StaffCodeForSite
                    ' A DBNull email is sent as an empty string, so the link never carries DBNull.
                    link.Email = If(.StaffEmailForSite Is DBNull.Value, "", .StaffEmailForSite)
                    link.IsEnabled = (.IsEnabled = StringTable.StringTable.GetMessageText(12138))
                    link.IsAdmin = (.IsAdmin = StringTable.StringTable.GetMessageText(12138))
                    link.IsStaff = (.IsStaff = StringTable.StringTable.GetMessageText(12138))
                    ' CSng throws on DBNull or non-numeric text, and the Catch below turns that
                    ' into a False result.
                    link.LengthofWorkDayForLeave = CSng(.LengthofWorkDayForLeave)
                    link.AllowRosterViewSingle = (.AllowRosterViewSingle = StringTable.StringTable.GetMessageText(12138))
                    link.AllowRosterViewAll = (.AllowRosterViewAll = StringTable.StringTable.GetMessageText(12138))
                    link.AllowLeaveBooking = (.AllowLeaveBooking = StringTable.StringTable.GetMessageText(12138))
                    link.AllowAvailability = (.AllowAvailability = StringTable.StringTable.GetMessageText(12138))
                    link.AllowStaffNotesToEmployer = (.AllowStaffNotesToEmployer = StringTable.StringTable.GetMessageText(12138))
                    link.AllowViewSales = (.AllowViewSales = StringTable.StringTable.GetMessageText(12138))
                    link.AllowMobileClockin = (.AllowMobileClockin = StringTable.StringTable.GetMessageText(12138))
                    link.CanApproveLeave = (.CanApproveLeave = StringTable.StringTable.GetMessageText(12138))
                    ' errorMessage is passed ByRef, so the API call can set it directly.
                    result = api.MirrorSiteStaffLinkToMongo(link, errorMessage)
                End With
            Catch ex As Exception
                ' ex.ToString() gives the exception type, message and stack trace, not just
                ' Message.
                errorMessage = ex.ToString()
                result = False
            End Try
            Return result
        End Function

    End Module
End Namespace
