Namespace WelroDex
Partial Public Class frmStaffSelectExport

    ''' <summary>
    ''' Fills the list right away through PopulateForAPI, from the cloud staff lists.
    ''' </summary>
    Public Sub New(PayrollFormat As modEnums.enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, StaffOrig As ObsaTo.Core.StaffList, StaffToChange As ObsaTo.Core.StaffList, SiteCode As String)
        InitializeComponent()

        PopulateForAPI(PayrollFormat, Mappings, StaffOrig, StaffToChange, SiteCode)
    End Sub

End Class
End Namespace
