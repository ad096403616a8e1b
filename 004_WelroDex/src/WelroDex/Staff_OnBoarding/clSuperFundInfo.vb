' Holds one fund's fields. The summary loader fills only FundRef, Name and URL, and the detail
' loader fills the rest.
Namespace WelroDex.Staff_OnBoarding
Public Class clSuperFundInfo
    Public Property FundRef As String
    Public Property Name As String
    Public Property UniqueSuperIdentifier As String
    Public Property ProductName As String
    Public Property ContributionRestrictions As String
    Public Property FromDate As Date
    Public Property ToDate As Date
    Public Property URL As String
    Public Property ABN As String
End Class
End Namespace
