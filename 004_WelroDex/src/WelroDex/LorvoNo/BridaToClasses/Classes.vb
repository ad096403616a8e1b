' Shared string fields hold the text keys for site records and for staff records, so callers refer
' to each key through a field instead of repeating the literal. Each value equals its field name,
' with one casing difference in the staff set.
Imports Microsoft.VisualBasic

Namespace WelroDex.LorvoNo.BridaToClasses
    ''' <summary>
    ''' These fields are shared and not read-only, so assigning one anywhere changes the key every
    ''' caller sees.
    ''' </summary>
    Public Class SiteDTNames
        Public Shared PayrollSitename As String = "PayrollSitename"
        Public Shared Sitename As String = "Sitename"
        Public Shared CentralSiteCode As String = "CentralSiteCode"
        Public Shared SiteCode As String = "SiteCode"
        Public Shared CompanyId As String = "CompanyId"
        Public Shared SiteLinkID As String = "SiteLinkID"
        Public Shared IsCentral As String = "IsCentral"
        Public Shared Enable As String = "Enable"
        Public Shared SiteCompanyID As String = "SiteCompanyID"
        Public Shared APIKEY As String = "APIKEY"
    End Class

    Public Class StaffDTNames
        Public Shared PayrollSitename As String = "PayrollSitename"
        Public Shared Sitename As String = "Sitename"
        Public Shared StaffCode As String = "StaffCode"
        Public Shared FirstName As String = "FirstName"
        Public Shared Surname As String = "Surname"
        Public Shared DomeOperatorId As String = "DomeOperatorId"
        Public Shared CentralSiteCode As String = "CentralSiteCode"
        Public Shared SiteCode As String = "SiteCode"
        Public Shared DomeCompanyId As String = "DomeCompanyId"
        Public Shared CompanyId As String = "CompanyId"
        Public Shared OperatorId As String = "OperatorId"
        ''' <summary>
        ''' The value is spelled "Fullname" with a lower-case n, unlike the field name; any
        ''' case-sensitive key match must use this spelling.
        ''' </summary>
        Public Shared FullName As String = "Fullname"
        Public Shared Partname As String = "Partname"
        ''' <summary>
        ''' Brackets let the keyword Select serve as a field name.
        ''' </summary>
        Public Shared [Select] As String = "Select"
        Public Shared StaffLinkID As String = "StaffLinkID"
        Public Shared Terminated As String = "Terminated"
    End Class
End Namespace
