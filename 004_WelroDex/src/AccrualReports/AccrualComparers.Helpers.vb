Imports WelroDex

Namespace AccrualReports
Partial Module AccrualComparers

    ''' <summary>True while the form is open (created and not yet disposed).</summary>
    Friend Function IsFormActive(ByVal form As Form) As Boolean
        Return form IsNot Nothing AndAlso Not form.IsDisposed
    End Function

    ''' <summary>Loads the pay groups of the batch; "" loads the site's own.</summary>
    Friend Sub ReadPayGroups(ByVal payGroupBatch As String)
        _comodSerialise.CentralisedReadPayGroups(payGroupBatch)
    End Sub

    Friend Sub ApplyColourPalette()
        Global.App.RosterHelpers.ApplyPastelColours()
    End Sub

    Friend Function ToPrintStaff(ByVal staffList As ObsaTo.Core.StaffList) As Object
        Return StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(staffList)
    End Function

    Friend Sub ShowDialogFor(ByVal form As Form, ByVal owner As IWin32Window)
        form.ShowDialog(owner)
    End Sub

    Friend Function ApplyCustomAward(ByVal timesheet As ObsaTo.Core.Timesheet, ByVal award As ObsaTo.Core.CustomisedAward) As ObsaTo.Core.CustomisedAward
        Return _comodMain.UseCustomisedAwardFromTimesheetOrServer(timesheet, award)
    End Function

    ''' <summary>Orders accrual adjustments by their effective date, earliest first.</summary>
    Friend NotInheritable Class ComparisonCache
        Public Shared ReadOnly [Default] As New ComparisonCache

        Public Function CompareByEffectiveOrder(ByVal a As clAccruals.clAdjust, ByVal b As clAccruals.clAdjust) As Integer
            Return a.Effective.CompareTo(b.Effective)
        End Function
    End Class

End Module
End Namespace
