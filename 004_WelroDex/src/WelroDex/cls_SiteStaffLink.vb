' Declares the data of one CloudStaffSiteLink record as public fields, one per column, which the
' class's read and write methods copy to and from the database.
Imports System.ServiceModel.Channels
Imports System.ServiceModel
Imports MemCompressor
Imports WelroDex.Cloud.Session
Imports Renci.SshNet


Namespace WelroDex
Partial Public Class cls_SiteStaffLink
    ''' <summary>
    ''' StaffSiteLinkID is used only in DoAddUpdate's existence check; DoRead does not fill it and
    ''' DoAdd does not insert it.
    ''' </summary>
    Public StaffSiteLinkID As Integer
    Public StaffID As String
    Public MainSiteCode As String
    Public LinkedSiteCode As String
    Public StaffCodeForSite As String
    ''' <summary>
    ''' Flag-style fields such as IsStaff and the Allow fields are held as text and written quoted,
    ''' as held in DoAdd and trimmed in DoUpdate.
    ''' </summary>
    Public IsStaff As String
    Public NonPayRollStaff As String
    Public IsAdmin As String
    Public IsEnabled As String
    Public ExternalPayrollCode As String
    ''' <summary>
    ''' Dates are held as text. DoRead leaves Startdate, StaffDOBforSite, TerminationDate,
    ''' WhenCreated and WhenChanged unchanged when their columns are null.
    ''' </summary>
    Public Startdate As String
    Public StaffEmailForSite As String
    Public StaffFirstNameForSite As String
    Public StaffSurnameForSite As String
    Public DisplayName As String
    Public StaffDOBforSite As String
    Public EmployeePhNumber As String
    Public EmployeeMobileNumber As String
    Public PayGroup As String
    Public Department As String
    Public AllowRosterViewSingle As String
    Public AllowRosterViewAll As String
    Public AllowLeaveBooking As String
    Public AllowAvailability As String
    Public AllowStaffNotesToEmployer As String
    Public AllowViewSales As String
    Public AllowMobileClockin As String
    Public MobileClockinWithApp As String
    Public CanApproveLeave As String
    Public StaffTerminated As String
    Public TerminationDate As String
    Public InvalidEmail As String
    Public DoNotShowOnPrintedRoster As String
    Public WhoCreated As String
    Public WhenCreated As String
    Public WhoChanged As String
    Public WhenChanged As String
    Public RecordStatus As String
    ''' <summary>
    ''' Besides the ID, this is the only non-String field. It is turned into text when written and
    ''' converted back from text on read, so a null column makes DoRead return False.
    ''' </summary>
    Public LengthofWorkDayForLeave As Double
    Public SiteContractAdmin As String
    Public RawStaffCodeForSite As String
    Public NFUserNumber As String


End Class
End Namespace
