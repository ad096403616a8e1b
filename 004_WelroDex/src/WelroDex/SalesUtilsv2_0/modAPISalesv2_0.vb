' Fetches a site's sales for a date range through the ObsaTo.Core service, running the request via
' _comodLockForm.DoProcess with the calling form. Read packs its arguments into a SalesRequest.
' The lambda builds a second SalesRequest with the outcome. Read then returns the sales list or
' shows the returned message.
Namespace WelroDex.SalesUtilsv2_0
Public Module modAPISalesv2_0

    Public Function Read(Form As Windows.Forms.Form, _
                       SiteName As String, _
                       FromDate As Date, _
                       ToDate As Date, _
                       ByRef outSales As ObsaTo.Core.SalesList, _
                       Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim params As New SalesRequest
        params.SiteName = SiteName
        params.FromDate = FromDate
        params.ToDate = ToDate
        ' The service comes from _comodMain at call time, so the worker uses whatever instance is
        ' set there.
        params.Service = _comodMain.BridaToAPIv2_0

        Dim ret As SalesRequest
        ret = _comodLockForm.DoProcess(Form, _
                                       Function(updatePercentage As _comodLockForm.delUpdatePercentage, request As SalesRequest) As SalesRequest
                                           ' A new object holds the outcome so the input request
                                           ' stays unchanged; its Sales and Message fields are
                                           ' handed to GetSales to fill.
                                           Dim result As New SalesRequest
                                           result.Success = request.Service.GetSales(request.SiteName, _
                                                                                     request.FromDate, _
                                                                                     request.ToDate, _
                                                                                     result.Sales, _
                                                                                     result.Message)
                                           Return result
                                       End Function, _
                                       params, _
                                       "", "", False, _
                                       ReEnableControlsOnSuccess, False)

        ' A Nothing result returns False without a message; a failed call shows its message and
        ' also returns False, leaving outSales unchanged.
        If Not ret Is Nothing Then
            If ret.Success = True Then
                outSales = ret.Sales
                Return True
            Else
                MessageBox.modMessageBox.Show(Form, ret.Message, My.Application.Info.AssemblyName)
            End If
        End If

        Return False
    End Function

    Private Class SalesRequest
        Public SiteName As String
        Public Sales As ObsaTo.Core.SalesList
        Public FromDate As Date
        Public ToDate As Date
        Public Message As String
        Public Success As Boolean

        Public Service As ObsaTo.Core
    End Class
End Module
End Namespace
