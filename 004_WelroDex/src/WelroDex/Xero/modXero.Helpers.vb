Namespace WelroDex.Xero
Partial Public Module modXero

    Private Function IsLoggedInAsEngineer(ByVal access As Object) As Boolean
        Return DirectCast(access, clAccess).IsSystemEngineer
    End Function

    Private Sub SetXeroLoginDetails(ByVal form As Form, ByVal payrollFormat As modEnums.enmPayrollFormat, ByVal siteName As String,
                                    ByVal xeroUserName As String, ByVal xeroPassword As String,
                                    ByVal useManualWebAuth As Boolean, ByVal useFullManualWebAuth As Boolean,
                                    ByVal defaultOrgName As String)
        SetLoginDetails(form, payrollFormat, siteName, xeroUserName, xeroPassword, useManualWebAuth, useFullManualWebAuth, defaultOrgName)
    End Sub

    ''' <summary>The HTML inside a page element, or "" when there is no element.</summary>
    Private Function GetElementHtml(ByVal element As Object) As Object
        Dim htmlElement As HtmlElement = TryCast(element, HtmlElement)
        If htmlElement Is Nothing Then Return ""
        Return If(htmlElement.InnerHtml, "")
    End Function

End Module
End Namespace
