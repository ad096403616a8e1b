' Fetches roster, rotation, template, timesheet and paysheet lists for a site by handing
' FetchLists and a request object to _comodLockForm.DoProcess. Both Get overloads build the same
' ListRequestState and read DoProcess's result as a ListRequestState. The first uses the shared
' _comodMain.BridaToAPIv2_0 core and shows failures in a message box over the given form. The
' second takes the core from the caller and returns the error text through outError.
Imports WelroDex._comodLockForm
Imports ObsaTo

Namespace WelroDex.ListUtilsv2_0
Module modAPIListv2_0

#Region "Get list"

    ''' <summary>
    ''' Gets lists from the server
    ''' </summary>
    Public Function [Get](Form As Form, SiteName As String, Rosters As Boolean, Rotations As Boolean, Templates As Boolean,
                          Timesheets As Boolean, Paysheets As Boolean, ByRef outLists As Core.Lists,
                          Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

        ' All inputs go into one object because FetchLists receives a single request argument
        ' through DoProcess.
        Dim dd As New ListRequestState
        With dd
            .SiteName = SiteName
            .Rosters = Rosters
            .Rotations = Rotations
            .Templates = Templates
            .Timesheets = Timesheets
            .Paysheets = Paysheets
            .Core = _comodMain.BridaToAPIv2_0
        End With

        Dim LockFormResult As ListRequestState =
            _comodLockForm.DoProcess(Form, AddressOf FetchLists, dd, "", "", False, ReEnableControlsOnSuccess, False)

        ' A Nothing result returns False with no message, and outLists stays as the caller passed
        ' it.
        If IsNothing(LockFormResult) Then
            Return False
        End If

        With LockFormResult
            If .Success Then
                outLists = .Lists
                Return True
            Else
                ' The form owns the message box; outLists is left unchanged on failure.
                MessageBox.Show(Form, .ErrorMessage, My.Application.Info.AssemblyName)
            End If
        End With

        Return False

    End Function

    Private Function FetchLists(ByVal UpdatePercentage As delUpdatePercentage, ByVal Request As ListRequestState) _
        As ListRequestState

        ' The request object is not reused, so only Lists, ErrorMessage and Success are set on the
        ' result.
        Dim Result As New ListRequestState

        ' GetLists fills Lists and ErrorMessage through its last two arguments, and its Boolean
        ' return becomes Success.
        Result.Success =
            Request.Core.GetLists(Request.SiteName, Request.Rosters, Request.Rotations,
                                  Request.Templates, Request.Timesheets, Request.Paysheets,
                                  Result.Lists, Result.ErrorMessage)

        Return Result

    End Function

#End Region

#Region "Get list v2.1"

    ''' <summary>
    ''' Gets lists from the server
    ''' </summary>
    Public Function [Get](BridaToAPIv2_0 As Core, SiteName As String, Rosters As Boolean, Rotations As Boolean,
                          Templates As Boolean, Timesheets As Boolean, Paysheets As Boolean, ByRef outLists As Core.Lists,
                          ByRef outError As String) As Boolean

        Dim dd As New ListRequestState
        With dd
            .SiteName = SiteName
            .Rosters = Rosters
            .Rotations = Rotations
            .Templates = Templates
            .Timesheets = Timesheets
            .Paysheets = Paysheets
            .Core = BridaToAPIv2_0
        End With

        ' No form is passed, so failures are reported only through outError.
        Dim LockFormResult As ListRequestState =
            _comodLockForm.DoProcess(Nothing, AddressOf FetchLists, dd, "", "", False, True, False)

        ' outError is left unchanged here, unlike the failure branch below.
        If IsNothing(LockFormResult) Then
            Return False
        End If

        With LockFormResult
            If .Success Then
                outLists = .Lists
                Return True
            Else
                outError = .ErrorMessage
            End If
        End With

        Return False

    End Function

#End Region

    Private Class ListRequestState
        Public SiteName As String
        Public Rosters As Boolean
        Public Rotations As Boolean
        Public Templates As Boolean
        Public Timesheets As Boolean
        Public Paysheets As Boolean
        Public Lists As Core.Lists
        Public ErrorMessage As String
        Public Success As Boolean
        Public Core As Core
    End Class

End Module
End Namespace
