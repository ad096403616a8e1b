' Adds to a partial class a nested holder for one staff member's numeric ID, pay group and base
' hourly rate, and declares two event-handler delegate signatures.
Imports C1.C1Report
Namespace WelroDex
Partial Public Class frmRGBOOTReport
    Inherits frmRGBaseReport

#Region "CLASS - Class to get order staff ID"
    Public Class clsSelectedStaffInfo
        Public StaffID As Long
        Public PayGroup As String
        Public BaseHourlyRate As Double
        Public Sub New(StaffID As String, PayGroup As String, BaseHourlyRate As Double)
            ' CLng converts the text ID: a non-numeric or empty string throws
            ' InvalidCastException, and a fractional one rounds to even, so "12.5" becomes 12.
            Me.StaffID = CLng(StaffID)
            Me.PayGroup = PayGroup
            Me.BaseHourlyRate = BaseHourlyRate
        End Sub
    End Class
#End Region

#Region "DELEGATES - for events"
    Public Delegate Sub GridSelectionChangedEventHandler(sender As Object, e As System.EventArgs)
    Public Delegate Sub RefreshSiteListEventHandler()
#End Region

End Class
End Namespace
