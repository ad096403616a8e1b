' Loads and saves roster templates on a server while a form is locked. Read and Write each pack
' their arguments into a TemplateContext and hand a private worker, LoadTemplate or SaveTemplate,
' to _comodLockForm.DoProcess. They then inspect the object that the worker returns. Read gives
' back two copies: the server version, which Write sends back alongside the edited copy, and an
' editable version that is validated and cleaned locally. Write stamps audit details on the edited
' copy before saving, then shows any warnings or errors joined by line breaks.
Imports WelroDex.MessageBox
Imports SolriNia

Namespace WelroDex.RosterUtilsv1_0._Template
    Public Module modAPITemplate

        ''' <summary> Gets a template from the server </summary>
        '''
        ''' <param name="Form"> Form to block users on</param>
        ''' <param name="StartDate"> Start date of the template by which to identify it on the server</param>
        ''' <param name="Name"> Name of the template by which to identify it on the server</param>
        ''' <param name="stfUse">staff member by which to validate template.  Can pass Nothing.</param>
        ''' <param name="outOrigTemplate"> Returns the original template (server version) - must always be passed back into the server as the second reference</param>
        ''' <param name="outTemplateToChange"> Returns the template object that the user can edit on his side</param>
        ''' <param name="ReEnableControlsOnSuccess"> Optional! Passed to _comodLockForm - if you set this to False, your form must be manually re-enabled</param>
        Public Function Read(Form As Form, ByVal StartDate As Date, ByVal Name As String, ByVal stfUse As clStaff, ByRef outOrigTemplate As Core.Roster, ByRef outTemplateToChange As Core.Roster, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
            Dim Params As TemplateContext
            Dim Result As TemplateLoadResult

            Params = New TemplateContext
            Params.StartDate = StartDate
            Params.Name = Name

            ' DoProcess runs LoadTemplate with Params. A Nothing result makes Read return False
            ' without showing any message.
            Result = _comodLockForm.DoProcess(Form, New _comodLockForm.delRoutineToCall(AddressOf LoadTemplate), Params, "", "", False, ReEnableControlsOnSuccess:=ReEnableControlsOnSuccess)
            If Result Is Nothing Then Return False

            If Not Result.Succeeded Then
                ' Title is filled by the server call, so on failure it carries the text shown to
                ' the user.
                Show(Form, Result.Title, My.Application.Info.AssemblyName)
                Return False
            End If

            outOrigTemplate = Result.OrigTemplate
            ' Only the server copy has its splits sorted. The editable copy instead goes through
            ' three clean-up steps in this order: department and split-time checks, removal of
            ' zero-length and negative splits, then role checks.
            SortSplits(outOrigTemplate)
            outTemplateToChange = Result.ChangedTemplate

            modAPIRosterv1_0.ValidateDepartmentsAndSplitTimes(outTemplateToChange, stfUse, _comodFiles.GarviDex.GetAllDepartmentNames)
            modAPIRosterv1_0.KillZeroLengthAndNegativeSplits(outTemplateToChange)
            modAPIRosterv1_0.ValidateRoles(outTemplateToChange, stfUse, StartDate, True)

            Return True
        End Function


        ''' <summary>
        ''' Output of LoadTemplate. The two rosters and Title are filled by the server call, and
        ''' Succeeded is its return value.
        ''' </summary>
        Private Class TemplateLoadResult
            Public OrigTemplate As Core.Roster   ' original template
            Public ChangedTemplate As Core.Roster   ' template to change
            Public Title As String
            Public Succeeded As Boolean
        End Class

        ''' <summary>
        ''' Serves Read only as input, through StartDate and Name. For Write it is both the input to
        ''' SaveTemplate and the object SaveTemplate returns, carrying Saved and the message lists.
        ''' </summary>
        Private Class TemplateContext
            Public StartDate As Date
            Public Name As String
            Public OrigTemplate As Core.Roster
            Public ChangedTemplate As Core.Roster
            Public ErrorMessages As List(Of String)
            Public WarningMessages As List(Of String)
            Public Saved As Boolean
        End Class

        ''' <summary>
        ''' Looks up each day by date rather than by index: StartDate plus i for i from 0 to
        ''' Days.Count - 1. With three days starting on a Monday, it reads Monday, Tuesday and
        ''' Wednesday, so Days needs an entry for each of those dates. Each shift's splits are
        ''' sorted in place by ascending StartTime.
        ''' </summary>
        Private Sub SortSplits(ByRef Template As Core.Roster)

            For i As Integer = 0 To Template.Days.Count - 1
                With Template.Days(Template.StartDate.AddDays(i))
                    For j As Integer = 0 To .Shifts.Count - 1
                        .Shifts(j).Splits.Sort(Function(p1 As Core.Split, p2 As Core.Split) p1.StartTime.CompareTo(p2.StartTime))
                    Next
                End With
            Next

        End Sub


        Private Function LoadTemplate(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As TemplateContext) As TemplateLoadResult
            Dim Result As New TemplateLoadResult

            ' Uses the session user name. GetTemplates writes both templates and Title straight
            ' into the result fields.
            Result.Succeeded = _comodMain.BridaToAPIv1_0.GetTemplates(WelroDex.Cloud.Session.modSession.Username, Params.StartDate, Params.Name, Result.OrigTemplate, Result.ChangedTemplate, Result.Title)

            Return Result
        End Function

        Public Function Write(Form As Form, ByVal StartDate As Date, ByVal Name As String, ByVal OrigTemplate As Core.Roster, ByVal ChangedTemplate As Core.Roster, Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
            Dim Params As TemplateContext
            Dim Result As TemplateContext

            Dim strErr As String
            Dim strWarnings As String
            Dim strUsername As String
            Dim i As Integer
            Dim c As Integer, cMax As Integer

            ' Runs on the edited template before any audit fields are set or anything is sent.
            modAPIRosterv1_0.CheckForWrite(ChangedTemplate, StartDate)

            ' The local user stays empty when Access is Nothing. For a system engineer, a fixed
            ' string resource is recorded instead of the actual name.
            strUsername = ""
            If _comodFiles.Access IsNot Nothing Then
                If _comodFiles.Access.IsSystemEngineer Then
                    strUsername = StringResources2.StringTable.GetMessageText(242206)
                Else
                    strUsername = _comodFiles.Access.UserName
                End If
            End If

            ' Audit fields are written onto the ChangedTemplate object that is then saved,
            ' replacing whatever values it held.
            With ChangedTemplate.Audit
                .Server = WelroDex.Cloud.Session.modSession.OrigHost
                .LocalUser = strUsername
                .UserName = WelroDex.Cloud.Session.modSession.OrigUsername
                .UserDesc = WelroDex.Cloud.Session.modSession.OrigUserDesc
                .Location = WelroDex.Cloud.Session.modSession.OrigLocation
            End With


            Params = New TemplateContext
            Params.StartDate = StartDate
            Params.Name = Name
            Params.OrigTemplate = OrigTemplate
            Params.ChangedTemplate = ChangedTemplate

            Result = _comodLockForm.DoProcess(Form, New _comodLockForm.delRoutineToCall(AddressOf SaveTemplate), Params, "", "", False, ReEnableControlsOnSuccess:=ReEnableControlsOnSuccess)
            If Result Is Nothing Then Return False

            ' On success, warnings are shown only if there are any, and True is returned either
            ' way. The join adds vbCrLf only after the first item, so "A" and "B" become "A", a
            ' line break, then "B".
            If Result.Saved = True Then
                If Result.WarningMessages.Count > 0 Then
                    strWarnings = ""
                    For i = 0 To Result.WarningMessages.Count - 1
                        strWarnings &= If(strWarnings = "", "", vbCrLf) & Result.WarningMessages(i)
                    Next

                    Show(Form, strWarnings, My.Application.Info.AssemblyName)
                End If

                Return True
            End If

            ' On failure, the error messages are joined the same way, and the box is shown even
            ' when the list is empty.
            strErr = ""
            cMax = Result.ErrorMessages.Count - 1
            For c = 0 To cMax
                strErr &= If(strErr = "", "", vbCrLf) & Result.ErrorMessages(c)
            Next

            Show(Form, strErr, My.Application.Info.AssemblyName)
            Return False
        End Function

        Private Function SaveTemplate(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As TemplateContext) As TemplateContext
            Dim Result As TemplateContext

            Result = New TemplateContext
            ' Both message lists are taken from this call, and Write reads their Count afterwards.
            Result.Saved = _comodMain.BridaToAPIv1_0.UpdateTemplate(WelroDex.Cloud.Session.modSession.Username, Params.StartDate, Params.Name, Params.OrigTemplate, Params.ChangedTemplate, Result.ErrorMessages, Result.WarningMessages)

            Return Result
        End Function


    End Module
End Namespace
