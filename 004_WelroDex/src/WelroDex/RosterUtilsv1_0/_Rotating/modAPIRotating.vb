' Reads and writes a rotating roster for a given start date and week number. Each public call
' hands a RotationRequest to DoProcess along with a private worker, and the worker calls
' BridaToAPIv1_0 under the session Username. Read gets back a RotationResult holding the original
' and changed rosters. It sorts the splits of the original and cleans up and validates the changed
' one. Write stamps audit details on the changed roster and sends both rosters. It shows any
' errors or warnings that come back.
Imports WelroDex.MessageBox.modMessageBox
Imports WelroDex.Cloud.Session.modSession
Imports SolriNia.Core
Imports _comodLockForm
Imports _comodMain

Namespace WelroDex.RosterUtilsv1_0._Rotating
Public Module modAPIRotating
#Region "Read"

    ''' <summary>
    ''' Returns False without a message when DoProcess yields Nothing, and returns False after
    ''' showing StatusMessage when the fetch fails. Only on success are both ByRef rosters assigned.
    ''' </summary>
    Public Function Read(ByVal Form As System.Windows.Forms.Form, ByVal StartDate As Date, ByVal WeekNo As Integer,
                         ByVal stfUse As clStaff, ByRef outOrigRotating As Roster, ByRef outRotatingToChange As Roster,
                         Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim Params As New RotationRequest
        With Params
            .StartDate = StartDate
            .WeekNo = WeekNo
        End With
        Dim Results As RotationResult

        ' GetRotations runs through DoProcess, which gets the Params and the flags shown, and its
        ' RotationResult comes back here.
        Results = DoProcess(Form, AddressOf GetRotations, Params, "", "", False, ReEnableControlsOnSuccess, False)

        If Results Is Nothing Then
            Return False
        End If

        If Not Results.Succeeded Then
            WelroDex.MessageBox.modMessageBox.Show(Form, Results.StatusMessage, My.Application.Info.AssemblyName)
            Return False
        End If

        outOrigRotating = Results.OriginalRoster
        ' Only the original roster has its splits sorted here, while the changed roster goes
        ' through the validation steps below.
        EnsureSplitsAreInCorrectOrder(outOrigRotating)
        outRotatingToChange = Results.ChangedRoster

        ' Department and split-time checks run first, then zero-length and negative splits are
        ' removed, and role validation runs last on what remains.
        ValidateDepartmentsAndSplitTimes(outRotatingToChange, stfUse, GarviDex.GetAllDepartmentNames)
        KillZeroLengthAndNegativeSplits(outRotatingToChange)
        ValidateRoles(outRotatingToChange, stfUse, StartDate, True)

        Return True

    End Function
    ''' <summary>
    ''' Sorts the splits of every shift into ascending StartTime order, so for example splits
    ''' starting at 13:00 and 09:00 end up as 09:00 then 13:00. Days are fetched by date key from
    ''' StartDate onward, so Days needs an entry for each date from StartDate to StartDate plus
    ''' Count minus one.
    ''' </summary>
    Private Sub EnsureSplitsAreInCorrectOrder(ByRef CycleToChange As Roster)

        Dim r As Integer
        Dim s As Integer
        Dim Day As RosterDay
        Dim Max As Integer

        'go through the shifts and ensure that the splits are in the correct order
        For r = 0 To CycleToChange.Days.Count - 1 'go through each day

            Day = CycleToChange.Days(CycleToChange.StartDate.AddDays(r)) 'translates to the relative day this is because if the roster is cycle, then the days just flow on in the list
            Max = Day.Shifts.Count - 1

            For s = 0 To Max 'go through each shift

                Day.Shifts(s).Splits.Sort(Function(p1, p2) p1.StartTime.CompareTo(p2.StartTime))


            Next 's'

            Day = Nothing

        Next 'r'

    End Sub
    ''' <summary>
    ''' Carries the worker's output back to Read, and its roster and message fields are filled
    ''' through the ByRef arguments of GetRotations.
    ''' </summary>
    Private Class RotationResult
        Public OriginalRoster As Roster
        Public ChangedRoster As Roster
        Public StatusMessage As String
        Public Succeeded As Boolean
    End Class

    Private Function GetRotations(ByVal UpdatePercentage As delUpdatePercentage, ByVal Params As RotationRequest) As RotationResult


        Dim Results As New RotationResult

        Results.Succeeded = BridaToAPIv1_0.GetRotations(Username, Params.StartDate, Params.WeekNo, Results.OriginalRoster, Results.ChangedRoster, Results.StatusMessage)

        Return Results


    End Function


#End Region

#Region "Write"

    ''' <summary>
    ''' CheckForWrite runs on the changed roster before anything is sent. The call returns False
    ''' when there is no result or the update failed, and it still returns True when only warnings
    ''' come back, after showing them.
    ''' </summary>
    Public Function Write(ByVal Form As System.Windows.Forms.Form, ByVal StartDate As Date, ByVal WeekNo As Integer, ByVal OrigRotating As Roster, ByVal ChangedRotating As Roster,
                          Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

        modAPIRosterv1_0.CheckForWrite(ChangedRotating, StartDate)

        Dim hst As String = ""
        ' hst stays empty when no Access object exists, and system engineers get a fixed literal
        ' instead of their user name.
        If _comodFiles.Access IsNot Nothing Then
            If _comodFiles.Access.IsSystemEngineer Then
                hst = "I done broked (46)"
            Else
                hst = _comodFiles.Access.UserName
            End If
        End If

        ' The audit is stamped before the request is built, so the changed roster that gets sent
        ' carries the server, the local user and the original user details.
        With ChangedRotating.Audit
            .Server = OrigHost
            .LocalUser = hst
            .UserName = OrigUsername
            .UserDesc = OrigUserDesc
            .Location = OrigLocation
        End With

        Dim Params As New RotationRequest
        With Params
            .StartDate = StartDate
            .WeekNo = WeekNo
            .OrigRotating = OrigRotating
            .ChangedRotating = ChangedRotating
        End With
        ' RotationRequest is used here both as the request and as the result type of
        ' UpdateRotation.
        Dim Results As RotationRequest
        Results = DoProcess(Form, AddressOf UpdateRotation, Params, "", "", False, ReEnableControlsOnSuccess, False)

        If Results Is Nothing Then
            Return False
        End If

        Dim i As Integer
        Dim strErrString As String = ""
        Dim strWarningString As String = ""

        If Not Results.Updated Then

            For i = 0 To Results.ErrorMessages.Count - 1
                ' Messages are joined with line breaks, so ["A","B"] becomes "A" followed by a
                ' newline and then "B".
                strErrString &= If(strErrString = "", "", vbNewLine) & Results.ErrorMessages(i)
            Next 'i

            WelroDex.MessageBox.modMessageBox.Show(Form, strErrString, My.Application.Info.AssemblyName)
            Return False
        End If

        If Results.WarningMessages.Count > 0 Then

            For i = 0 To Results.WarningMessages.Count - 1
                strWarningString &= If(strWarningString = "", "", vbNewLine) & Results.WarningMessages(i)
            Next 'i

            WelroDex.MessageBox.modMessageBox.Show(Form, strWarningString, My.Application.Info.AssemblyName)
        End If

        'return complete signal
        Return True

    End Function
    Private Class RotationRequest
        Public StartDate As Date
        Public WeekNo As Integer
        Public OrigRotating As Roster
        Public ChangedRotating As Roster
        Public ErrorMessages As New List(Of String) 'errors from validation
        Public WarningMessages As New List(Of String)
        Public Updated As Boolean
    End Class

    ''' <summary>
    ''' Builds a fresh RotationRequest in which only Updated, ErrorMessages and WarningMessages are
    ''' filled, and the date, week and rosters from Params are not copied over.
    ''' </summary>
    Private Function UpdateRotation(ByVal UpdatePercentage As delUpdatePercentage, ByVal Params As RotationRequest) As RotationRequest

        Dim Results As New RotationRequest

        Results.Updated = BridaToAPIv1_0.UpdateRotation(Username, Params.StartDate, Params.WeekNo, Params.OrigRotating, Params.ChangedRotating, Results.ErrorMessages, Results.WarningMessages)

        Return Results

    End Function
#End Region

End Module
End Namespace
