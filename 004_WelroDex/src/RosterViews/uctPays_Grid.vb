' Sorts the pays roster by a chosen mode, either by reordering the staff code list and rebuilding
' the view, or by sorting each day's rows in place.
Imports WelroDex.modMain
Imports WelroDex.modEnums
Imports WelroDex
Imports C1.Win.C1Report
Imports RosterViews

Namespace RosterViews
Partial Friend Class uctPaysNewLook
    Inherits WelroDex.uctPays

#If False Then ' repeats the fields of uctPaysNewLook in uctPaysNewLook.vb
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents cboDepartments As WelroDex.NewCombo
    Friend WithEvents cboSort As WelroDex.NewCombo
#End If

    Public Sub ApplyRosterSort(ByVal eSort As enmRosterSort)
        
        Dim Roster As clPays
        Dim Row As clPays.clRow


        ' In the by-staff view, a temporary clPays gets one row per staff code in day 0, so that
        ' the existing row sort can order the staff codes.
        If chkRosterByStaffMember.Checked Then
            Roster = New clPays

            For StaffCount As Integer = 0 To mPays.StaffCodeOrderFromRoster.Count - 1
                Row = New clPays.clRow(mPays.StaffCodeOrderFromRoster(StaffCount))
                Roster.Days(0).Rows.Add(Row)
            Next

            Roster.Days(0).Rows.Sort(App.RosterHelpers.CurrentStaff, eSort, mPays.StaffCodeOrderFromRoster)

            ' The list is replaced and then refilled from the sorted rows, and the tabs and strips
            ' are rebuilt from the new order.
            mPays.StaffCodeOrderFromRoster = New List(Of String)

            For RowCount As Integer = 0 To Roster.Days(0).Rows.Count - 1
                mPays.StaffCodeOrderFromRoster.Add(Roster.Days(0).Rows(RowCount).StaffCode)
            Next

            ExtSetupTabAndRosterStrips()
        Else

            ' Indexes 0 to 13 cover fourteen days of mPays, and each day is sorted on its own.
            For WeekDayIndex As Integer = 0 To 13
                mPays.Days(WeekDayIndex).Rows.Sort(App.RosterHelpers.CurrentStaff, eSort, mPays.StaffCodeOrderFromRoster)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Orders strings by their index in cboDepartments. If IndexOf gives 2 and 0, the result is 1,
    ''' so the first string sorts after the second. A string missing from the list gets -1 and sorts
    ''' first.
    ''' </summary>
    Private Function CompareComboItems(ByVal FirstItem As String, ByVal SecondItem As String) As Integer
        Return cboDepartments.Items.IndexOf(FirstItem).CompareTo(cboDepartments.Items.IndexOf(SecondItem))
    End Function


End Class
End Namespace
