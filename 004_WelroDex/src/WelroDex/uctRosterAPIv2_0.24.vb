' Formats staff names for the roster display, tells the staff-selection dialog whether a staff
' member is already rostered, and opens the copy-roster dialog. All three work on the day at
' GetCurrentDayIndex() days after App.RosterHelpers.RosterDate. ExtAlreadyChosen and the copy
' button both read that day's shifts in mRoster and the department filter msNewDepartmentFilter.
' ExtAlreadyChosen also reads mJustSelectedStaffCodes.
Imports RosterCopyForms

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits System.Windows.Forms.UserControl

    Implements frmStaffSelect_API.iParent
    Implements RosterForms.RosterForm.ILeaveView
    Implements RosterDayPicker.DayPickerForm.IDayCopyTarget
    Implements ReportLibrary.DayRosterForm.IRosterCopier

    ''' <summary>
    ''' Builds the label from an optional "TERMINATED" flag followed by the name. The whole label is
    ''' wrapped in parentheses for non-payroll entries.
    ''' </summary>
    Private Function GetNewLookLargeStaffName(StaffRec As clStaff.Entry) As String

        Dim StaffName As String
        With StaffRec

            'Staff terminated before this roster, or starting after it, are flagged.
            StaffName = If(.WasTerminatedBefore(App.RosterHelpers.RosterDate) OrElse .WillStartAfter(App.RosterHelpers.RosterDate.AddDays(If(GarviDex.FortnightlyRoster, 13, 6))), "TERMINATED", "")

            Dim Name As String = ""

            If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
                'Payroll Bureau should never prepend the login code
            Else
                ' An empty result here, or the payroll-bureau branch above, falls back to the
                ' record's own first name and surname.
                Name = RosterRules2.StaffRosterHelpers.GetStaffDisplayName(Cloud.Session.modSession.Username, .Code)
            End If

            Dim FirstName As String = ""
            Dim Surname As String = ""

            If Name = "" Then
                FirstName = .FirstName
                Surname = .Surname
            Else
                Dim aWords As String()
                aWords = Name.Split(" "c)
                ' A one-word display name cannot be split into parts, so it is returned straight
                ' away after the same non-payroll bracketing used at the end.
                If aWords.Count = 1 Then
                    StaffName &= Name

                    If .IsNonPayrollEntry Then
                        StaffName = "(" & StaffName & ")"
                    End If

                    Return StaffName
                End If

                ' With surname last, the first word is the first name and all later words form the
                ' surname. For example, "Ann van Dyke" gives FirstName "Ann" and Surname "van
                ' Dyke".
                If LocOpts.ShowSurnameLast Then
                    FirstName = aWords(0)
                    Surname = aWords(1)

                    'Get any rolled-over surnames
                    Dim n As Integer = 2
                    Do While n < aWords.Count
                        Surname &= " " & aWords(n)
                        n += 1
                    Loop
                Else
                    ' With surname first, commas also split words. The first word is the surname
                    ' and the rest form the first name, so "Smith John Paul" gives Surname "Smith"
                    ' and FirstName "John Paul".
                    aWords = Name.Split(" "c, ","c)
                    Surname = aWords(0)
                    FirstName = aWords(1)

                    'Get any rolled-over first names
                    Dim i As Integer = 2
                    Do While i < aWords.Count
                        FirstName &= " " & aWords(i)
                        i += 1
                    Loop
                End If
            End If

            ' When only one part is present, it is used without a separating space. Otherwise the
            ' order follows LocOpts.ShowSurnameLast.
            If Surname = "" AndAlso FirstName = "" Then
                StaffName &= ""
            ElseIf Surname = "" Then
                StaffName &= FirstName
            ElseIf FirstName = "" Then
                StaffName &= Surname
            ElseIf LocOpts.ShowSurnameLast Then
                StaffName &= FirstName & " " & Surname
            Else
                StaffName &= Surname & " " & FirstName
            End If

            If .IsNonPayrollEntry Then
                StaffName = "(" & StaffName & ")"
            End If

        End With

        Return StaffName

    End Function

    ''' <summary>
    ''' Returns True when the staff member already has a shift on the current day that counts under
    ''' the active department filter. It sets outInAnotherDept when that shift lies only in other
    ''' departments.
    ''' </summary>
    Public Function ExtAlreadyChosen(ByVal StaffCode As String, ByRef outInAnotherDept As Boolean) As Boolean Implements frmStaffSelect_API.iParent.ExtAlreadyChosen

        Dim Day As Date
        Dim DayIndex As Integer

        outInAnotherDept = False 'very pessomistic of me

        Day = App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex())

        DayIndex = Rostering.Calculations.RosterCalculations2.IndexOfShiftByStaff(mRoster.Days(Day), StaffCode)

        ' An index of -1 means the staff member has no shift on this day.
        If DayIndex = -1 Then
            Return False
        End If

        ' With no department filter, any shift on the day counts as chosen.
        If msNewDepartmentFilter.Count = 0 Then
            Return True
        End If

        If mRoster.Days(Day).Shifts(DayIndex) IsNot Nothing Then
            'Its a staff member with possible multiple shifts
            With mRoster.Days(Day).Shifts(DayIndex)
                If .Splits.Count = 0 Then
                    Return True 'no division amongst departments yet
                End If

                For iSplit As Integer = 0 To .Splits.Count - 1
                    If msNewDepartmentFilter.Contains(.Splits(iSplit).Department) Then
                        Return True
                    End If
                Next
            End With
        End If

        ' The shift exists but lies outside the filtered departments. It still counts only if the
        ' code was just picked in this session.
        outInAnotherDept = True

        Return mJustSelectedStaffCodes.Contains(StaffCode)

    End Function


    Private Sub btnCopyFrom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim HasWork As Boolean
        HasWork = False

        Dim StaffIndex As Integer
        Dim MaxDays As Integer

        ' MaxDays holds the last shift index of the current day, despite its name.
        MaxDays = mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex)).Shifts.Count - 1

        For StaffIndex = 0 To MaxDays

            ' One shift with at least one split is enough to mark the day as having work, so the
            ' loop stops there.
            If mRoster.Days(App.RosterHelpers.RosterDate.AddDays(GetCurrentDayIndex)).Shifts(StaffIndex).Splits.Count > 0 Then
                HasWork = True
                Exit For
            End If

        Next StaffIndex

        Dim frmCopyFrom As CopyRosterForm

        ' The dialog receives this control as its parent, the day index, the filter, the work flag
        ' and the submitted state.
        frmCopyFrom = New CopyRosterForm(Me, GetCurrentDayIndex, msNewDepartmentFilter, HasWork, mSubmitted)
        frmCopyFrom.ShowDialog(Me)

    End Sub


End Class
End Namespace
