Imports ObsaTo.Core
Imports WelroDex.RosterUtilsv2_0
Imports WelroDex.PayGroupUtilsv2_0
Imports WelroDex.MessageBox

Namespace WelroDex.RosterUtilsv2_0._Template
''' <summary>
''' Template operations in two forms. The overloads taking a ObsaTo.Core run without a
''' window and return errors through outError. The overloads taking a Form use the shared
''' WageLochAPIv2_0 instance and show errors in a message box.
''' </summary>
Module modAPITemplate

#Region "Private Classes"

    ''' <summary>
    ''' Shared result for the list and audit calls. Only the list matching the call is filled.
    ''' </summary>
    Private Class TemplateCallResult
        Public Message As String
        Public TemplateList As ObsaTo.Core.RosterList
        Public AuditList As ObsaTo.Core.AuditList
        Public ErrorText As String
        Public Succeeded As Boolean
    End Class

    Private Class DeleteResult
        Public Details As String
        Public Title As String
        Public ErrorText As String
        Public Succeeded As Boolean
    End Class

    ''' <summary>
    ''' Holds two copies of one template: the original as stored, for comparison on save, and a
    ''' second copy to be changed.
    ''' </summary>
    Private Class ReadResult
        Public OriginalRoster As Roster
        Public ChangedRoster As Roster
        Public ErrorText As String
        Public Succeeded As Boolean
    End Class

    ''' <summary>
    ''' Carries the input for every process. It is also WriteProcess's result, where DoRefresh holds
    ''' the update's success.
    ''' </summary>
    Private Class TemplateRequest
        Public SiteName As String
        Public StartDate As Date
        Public EndDate As Date
        Public TemplateName As String
        Public OriginalRoster As Roster
        Public UpdatedRoster As Roster
        ''' <summary>
        ''' Never Nothing by default, so WriteProcess can read RefreshState even when no refresh was
        ''' requested.
        ''' </summary>
        Public RefreshState As LocalCopyRefresh = New LocalCopyRefresh(False)
        Public ErrorText As String
        ''' <summary>
        ''' Created up front so Messages.Count can always be read and UpdateTemplate has a list to
        ''' fill.
        ''' </summary>
        Public Messages As New List(Of String)
        Public DoRefresh As Boolean
        Public WageLochApi As ObsaTo.Core
    End Class

#End Region

#Region "Public Methods"

#Region "Get Audit (API Compliant)"
    ''' <summary>
    ''' Get the Template History Log
    ''' </summary>
    ''' <param name="WL">An Instance of Wageloch</param>
    ''' <param name="SiteName">Sitename</param>
    ''' <param name="TemplateName">Template Name</param>
    ''' <param name="outAuditList">returns an AuditList</param>
    ''' <param name="outError">Any details pertaining to an error</param>
    ''' <returns>Returns true or false pertaining to the success of the method</returns>
    Public Function GetAudit(WL As ObsaTo.Core, SiteName As String, TemplateName As String, ByRef outAuditList As ObsaTo.Core.AuditList, ByRef outError As String) As Boolean

        Dim mParam As New TemplateRequest
        mParam.SiteName = SiteName
        mParam.TemplateName = TemplateName
        mParam.WageLochApi = WL

        Dim mReturn As TemplateCallResult = DoProcess(Nothing, AddressOf GetAuditProcess, mParam, "", "", False, True, False)

        ' When DoProcess returns Nothing, False is returned and outError is left as passed in.
        If mReturn Is Nothing Then
            Return False
        Else
            If mReturn.Succeeded Then
                outAuditList = mReturn.AuditList
                Return True
            Else
                outError = mReturn.ErrorText
                Return False
            End If
        End If

    End Function

#End Region
#Region "Get Audit (UI Compliant)"
    ''' <summary>
    ''' Get the Template History Log
    ''' </summary>
    ''' <param name="Form">Form</param>
    ''' <param name="SiteName">Sitename</param>
    ''' <param name="TemplateName">Template Name</param>
    ''' <param name="outAuditList">returns an AuditList</param>
    ''' <param name="ReEnableControlsOnSuccess">Option to disable controls on form</param>
    ''' <returns>Returns true or false pertaining to the success of the method</returns>
    Public Function GetAudit(Form As Form, SiteName As String, TemplateName As String, ByRef outAuditList As ObsaTo.Core.AuditList, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim mParam As New TemplateRequest
        mParam.SiteName = SiteName
        mParam.TemplateName = TemplateName
        ' UI overloads use the module's shared API instance, not one supplied by the caller.
        mParam.WageLochApi = _comodMain.BridaToAPIv2_0

        Dim mReturn As TemplateCallResult = DoProcess(Form, AddressOf GetAuditProcess, mParam, "", "", False, ReEnableControlsOnSuccess, False)

        If mReturn Is Nothing Then
            Return False
        Else
            If mReturn.Succeeded Then
                outAuditList = mReturn.AuditList
                Return True
            Else
                ' Errors are shown to the user instead of being returned.
                modMessageBox.Show(Form, mReturn.ErrorText, My.Application.Info.AssemblyName)
                Return False
            End If
        End If

    End Function
    ''' <summary>
    ''' Runs inside DoProcess. AuditList and ErrorText are filled by GetTemplateAudit.
    ''' </summary>
    Private Function GetAuditProcess(ByVal a As _comodLockForm.delUpdatePercentage, ByVal b As TemplateRequest) As TemplateCallResult

        Dim mReturn As New TemplateCallResult
        'Get the method
        mReturn.Succeeded = b.WageLochApi.GetTemplateAudit(b.SiteName, b.TemplateName, mReturn.AuditList, mReturn.ErrorText)

        Return mReturn

    End Function
#End Region
#Region "List (API Compliant)"
    ''' <summary>
    ''' Get Template List
    ''' </summary>
    ''' <param name="WL">An Instance of Wageloch</param>
    ''' <param name="SiteName">Sitename</param>
    ''' <param name="outTemplateList">returns a RosterList</param>
    ''' <param name="outError">Any details pertaining to an error</param>
    ''' <returns>Returns true or false pertaining to the success of the method</returns>
    Public Function List(WL As ObsaTo.Core, SiteName As String, ByRef outTemplateList As ObsaTo.Core.RosterList, ByRef outError As String) As Boolean

        Dim mParam As New TemplateRequest
        mParam.SiteName = SiteName
        mParam.WageLochApi = WL

        Dim mReturn As TemplateCallResult = DoProcess(Nothing, AddressOf ListProcess, mParam, "", "", False, True, False)

        If mReturn Is Nothing Then
            Return False
        Else
            If mReturn.Succeeded Then
                outTemplateList = mReturn.TemplateList
                Return True
            Else
                outError = mReturn.ErrorText
                Return False
            End If
        End If

    End Function

#End Region
#Region "List (UI Compliant)"
    ''' <summary>
    ''' Get Template List
    ''' </summary>
    ''' <param name="Form">Form</param>
    ''' <param name="SiteName">Sitename</param>
    ''' <param name="outTemplateList">returns a RosterList</param>
    ''' <param name="ReEnableControlsOnSuccess">Option to disable controls on form</param>
    ''' <returns>Returns true or false pertaining to the success of the method</returns>
    Public Function List(Form As Form, SiteName As String, ByRef outTemplateList As ObsaTo.Core.RosterList, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim mParam As New TemplateRequest
        mParam.SiteName = SiteName
        mParam.WageLochApi = _comodMain.BridaToAPIv2_0

        Dim mReturn As TemplateCallResult = DoProcess(Form, AddressOf ListProcess, mParam, "", "", False, ReEnableControlsOnSuccess, False)

        If mReturn Is Nothing Then
            Return False
        Else
            If mReturn.Succeeded Then
                outTemplateList = mReturn.TemplateList
                Return True
            Else
                modMessageBox.Show(Form, mReturn.ErrorText, My.Application.Info.AssemblyName)
                Return False
            End If
        End If

    End Function
    Private Function ListProcess(ByVal a As _comodLockForm.delUpdatePercentage, ByVal b As TemplateRequest) As TemplateCallResult

        Dim mReturn As New TemplateCallResult
        'Get the method
        mReturn.Succeeded = b.WageLochApi.GetTemplates(b.SiteName, mReturn.TemplateList, mReturn.ErrorText)

        Return mReturn

    End Function
#End Region
#Region "Delete(API Compliant)"
    ''' <summary>
    ''' Delete a Template
    ''' </summary>
    ''' <param name="WL">An Instance of Wageloch</param>
    ''' <param name="SiteName">Sitename</param>
    ''' <param name="TemplateName">Template Name</param>
    ''' <param name="outError">Any details pertaining to an error</param>
    ''' <returns>Returns true or false pertaining to the success of the method</returns>
    Public Function Delete(WL As ObsaTo.Core, SiteName As String, TemplateName As String, ByRef outError As String) As Boolean

        Dim mParam As New TemplateRequest
        mParam.SiteName = SiteName
        mParam.TemplateName = TemplateName
        mParam.WageLochApi = WL

        Dim mReturn As DeleteResult = DoProcess(Nothing, AddressOf DeleteProcess, mParam, "", "", False, True, False)

        If mReturn Is Nothing Then
            Return False
        ElseIf mReturn.Succeeded Then
            Return True
        Else
            outError = mReturn.ErrorText
            Return False
        End If

    End Function

#End Region
#Region "Delete(UI Complaint)"
    ''' <summary>
    ''' Delete a Template
    ''' </summary>
    ''' <param name="Form">Form</param>
    ''' <param name="SiteName">Sitename</param>
    ''' <param name="TemplateName">Template Name</param>
    ''' <param name="ReEnableControlsOnSuccess">Option to disable controls on form</param>
    ''' <returns>Returns true or false pertaining to the success of the method</returns>
    Public Function Delete(Form As Form, SiteName As String, TemplateName As String, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim mParam As New TemplateRequest
        mParam.SiteName = SiteName
        mParam.TemplateName = TemplateName
        mParam.WageLochApi = _comodMain.BridaToAPIv2_0

        Dim mReturn As DeleteResult = DoProcess(Form, AddressOf DeleteProcess, mParam, "", "", False, ReEnableControlsOnSuccess, False)

        If mReturn Is Nothing Then
            Return False
        ElseIf mReturn.Succeeded Then
            Return True
        Else
            modMessageBox.Show(Form, mReturn.ErrorText, My.Application.Info.AssemblyName)
            Return False
        End If

    End Function
    ''' <summary>
    ''' The text from GetAuditDescription is recorded with the deletion.
    ''' </summary>
    Private Function DeleteProcess(ByVal a As _comodLockForm.delUpdatePercentage, ByVal b As TemplateRequest) As DeleteResult

        Dim mReturn As New DeleteResult
        'Get the method
        mReturn.Succeeded = b.WageLochApi.DeleteTemplate(GetAuditDescription(), b.SiteName, b.TemplateName, mReturn.ErrorText)

        Return mReturn

    End Function
#End Region
#Region "Read(API Compliant)"
    ''' <summary>
    ''' Read a Template
    ''' </summary>
    ''' <param name="WL">An Instance of Wageloch</param>
    ''' <param name="SiteName">Sitename</param>
    ''' <param name="StartDate">The Roster Starting Date</param>
    ''' <param name="EndDate">The Roster End Date</param>
    ''' <param name="TemplateName">Template Name</param>
    ''' <param name="SiteGarviDex">GarviDex Settings of the Site</param>
    ''' <param name="SiteUserSettings">UserSettings of the Site</param>
    ''' <param name="SiteStaffList">StaffList of the Site</param>
    ''' <param name="SitePayGroups">PayGroups of the Site</param>
    ''' <param name="SitePubHols">Public Holidays of the Site</param>
    ''' <param name="SiteLocHols">Local Holidays of the Site</param>
    ''' <param name="outOrigRoster">Returns the Original Template in the database (used at the time of the Save process)</param>
    ''' <param name="outRosterToChange">Returns the Template in question from the database</param>
    ''' <param name="outError">Any details pertaining to an error</param>
    ''' <param name="ProceedValidation">Optional. When true (default) the Template is validated before being returned</param>
    ''' <returns>Returns true or false pertaining to the success of the method</returns>
    Public Function Read(WL As ObsaTo.Core, SiteName As String, StartDate As Date, EndDate As Date, TemplateName As String, SiteGarviDex As GarviDexSettings, _
                         SiteUserSettings As UserSettings, SiteStaffList As StaffList, SitePayGroups As PayGroups, SitePubHols As PubHols, SiteLocHols As PubHols, _
                         ByRef outOrigRoster As Roster, ByRef outRosterToChange As Roster, ByRef outError As String, _
                         Optional ProceedValidation As Boolean = True) As Boolean

        Dim mParam As New TemplateRequest
        mParam.SiteName = SiteName
        mParam.StartDate = StartDate
        mParam.EndDate = EndDate
        mParam.TemplateName = TemplateName
        mParam.WageLochApi = WL

        Dim mReturn As ReadResult = DoProcess(Nothing, AddressOf ReadProcess, mParam, "", "", False, True, False)

        If mReturn Is Nothing Then
            Return False
        Else
            If mReturn.Succeeded Then
                'Return the Original Template
                outOrigRoster = mReturn.OriginalRoster

                'Return the Template to Change
                outRosterToChange = mReturn.ChangedRoster

                'Validation of the Roster
                If ProceedValidation Then
                    ' Only the copy for changes is consolidated and validated. The original stays
                    ' exactly as read, so a later Write can be compared against what the database
                    ' held.
                    ConsolidateValidateRoster(outRosterToChange, SiteName, SiteGarviDex, SiteUserSettings, SiteStaffList, SitePayGroups, SitePubHols, SiteLocHols, StartDate, True)
                Else
                    ' Callers that skip validation still get this cleanup on the copy for changes.
                    ' The original is untouched either way.
                    KillZeroLengthAndNegativeSplitsAndShiftsAddedForBudget(outRosterToChange)
                End If

                Return True
            Else
                'Returns Value
                outError = mReturn.ErrorText

                Return False
            End If
        End If

    End Function

#End Region
#Region "Read (UI Compliant)"
    ''' <summary>
    ''' Read the Template
    ''' </summary>
    ''' <param name="Form">Form</param>
    ''' <param name="SiteName">Sitename</param>
    ''' <param name="StartDate">The Roster Starting Date</param>
    ''' <param name="EndDate">The Roster Ending Date</param>
    ''' <param name="Name">The Template to Change</param>
    ''' <param name="stfUse">An instance of StaffList</param>
    ''' <param name="outOrigTemplate">Returns the Orginal Template</param>
    ''' <param name="outTemplateToChange">Returns the Template for Changes</param>
    ''' <param name="ReEnableControlsOnSuccess">Option to disable controls on form</param>
    ''' <returns>Returns true or false pertaining to the success of the method</returns>
    Public Function Read(Form As Form, SiteName As String, StartDate As Date, EndDate As Date, Name As String, stfUse As StaffList, ByRef outOrigTemplate As Roster, ByRef outTemplateToChange As Roster, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim mParam As New TemplateRequest
        mParam.SiteName = SiteName
        mParam.StartDate = StartDate
        mParam.EndDate = EndDate
        mParam.TemplateName = Name
        mParam.WageLochApi = _comodMain.BridaToAPIv2_0

        Dim mReturn As ReadResult = DoProcess(Form, AddressOf ReadProcess, mParam, "", "", False, ReEnableControlsOnSuccess, False)

        If mReturn Is Nothing Then
            Return False
        Else
            If mReturn.Succeeded Then
                outOrigTemplate = mReturn.OriginalRoster
                outTemplateToChange = mReturn.ChangedRoster

                'Consolidate and Validate the template
                ConsolidateValidateRoster(outTemplateToChange, SiteName, stfUse, _comodFiles.GarviDex.GetAllDepartmentNames(), StartDate, True)

                Return True
            Else
                modMessageBox.Show(Form, mReturn.ErrorText, My.Application.Info.AssemblyName)

                Return False
            End If
        End If

    End Function
    ''' <summary>
    ''' This GetTemplates overload takes the date range and template name, and returns both the
    ''' original and the changeable copy.
    ''' </summary>
    Private Function ReadProcess(ByVal a As _comodLockForm.delUpdatePercentage, ByVal b As TemplateRequest) As ReadResult

        Dim mReturn As New ReadResult
        'Get the method
        mReturn.Succeeded = b.WageLochApi.GetTemplates(b.SiteName, b.StartDate, b.EndDate, b.TemplateName, mReturn.OriginalRoster, mReturn.ChangedRoster, mReturn.ErrorText)

        Return mReturn

    End Function
#End Region
#Region "Write(API Complaint)"
    ''' <summary>
    ''' Write a Template
    ''' </summary>
    ''' <param name="WL">An Instance of Wageloch</param>
    ''' <param name="SiteLochsSoft">GarviDex</param>
    ''' <param name="SiteUserSettings">UserSettings</param>
    ''' <param name="SiteStaffList">StaffList</param>
    ''' <param name="SitePayGroups">PayGroups</param>
    ''' <param name="AuditDescription">The Audit Description used to qualify what action was being done</param>
    ''' <param name="SiteName">Sitename</param>
    ''' <param name="Name">Template Name</param>
    ''' <param name="inoutOrigTemplate">Returns the Original Template</param>
    ''' <param name="inoutUpdatedTemplate">Returns the Updated Template</param>
    ''' <param name="outError">Any details pertaining to an error</param>
    ''' <returns>Returns True or False pertaining to the success of this method</returns>
    Public Function Write(WL As ObsaTo.Core, SiteLochsSoft As GarviDexSettings, SiteUserSettings As UserSettings, SiteStaffList As StaffList, SitePayGroups As PayGroups, _
                          AuditDescription As String, _
                          SiteName As String, Name As String, _
                          ByRef inoutOrigTemplate As Roster, ByRef inoutUpdatedTemplate As Roster, ByRef outError As String) As Boolean

        'Write Date
        Dim dWrite As Date = inoutUpdatedTemplate.StartDate

        ModAPIRosterv2_0.CheckForWrite(inoutUpdatedTemplate, SiteLochsSoft, SiteUserSettings, dWrite)

        'Remove all days outside of the template period
        For iRemoveEndDate As Integer = inoutUpdatedTemplate.Days.Count - 1 To 0 Step -1

            ' The loop runs from the last index down, so removing a day never shifts keys that
            ' have not been visited yet.
            Dim aKey As Date = inoutUpdatedTemplate.Days.Items.Keys(iRemoveEndDate).Date

            ' The kept range runs from dWrite to the original template's EndDate. With no
            ' original, it ends dWrite plus 13 days for a fortnightly roster (14 days) or plus 6
            ' days (7 days). For example, a weekly template starting on the 1st keeps the 1st to
            ' the 7th.
            If aKey < dWrite Then
                inoutUpdatedTemplate.Days.Items.Remove(aKey)
            ElseIf aKey > If(inoutOrigTemplate Is Nothing, dWrite.AddDays(If(SiteLochsSoft.FortnightlyRoster, 13, 6)), inoutOrigTemplate.EndDate) Then
                inoutUpdatedTemplate.Days.Items.Remove(aKey)
            End If

        Next

        ' Uses the pay group in force on the template's start date.
        Dim mPayGroup As PayGroup = modAPIPayGroupv2_0.ActiveAt(SitePayGroups, dWrite)

        Dim mParam As New TemplateRequest
        mParam.SiteName = SiteName
        mParam.TemplateName = Name
        mParam.OriginalRoster = inoutOrigTemplate
        mParam.UpdatedRoster = inoutUpdatedTemplate
        ' The API write always requests a refresh, so WriteProcess always returns the rosters to
        ' copy back.
        mParam.RefreshState = New LocalCopyRefresh(True)
        mParam.WageLochApi = WL

        'Store the Pay Group in case anything changed
        ModAPIRosterv2_0.StoreStaffPayGroupsAndInBudgetColumns(inoutUpdatedTemplate, SiteStaffList, mPayGroup)

        Dim mReturn As TemplateRequest = DoProcess(Nothing, AddressOf WriteProcess, mParam, "", "", False, True, False)

        If mReturn Is Nothing Then
            Return False
        Else
            ' Success here is DoRefresh, which holds UpdateTemplate's return value.
            ' TemplateRequest has no Succeeded field.
            If mReturn.DoRefresh Then
                'Return the Original Template
                inoutOrigTemplate = mReturn.OriginalRoster

                'Return the Updated Template
                inoutUpdatedTemplate = mReturn.UpdatedRoster

                'Return the messages
                If mReturn.Messages.Count > 0 Then
                    ' Messages from a successful write are returned through outError, so outError
                    ' can be non-empty when True is returned. They are joined one per line:
                    ' messages "A" and "B" give "A", a newline, then "B".
                    Dim tmp As String = ""

                    For i As Integer = 0 To mReturn.Messages.Count - 1
                        tmp &= If(tmp = "", "", vbNewLine) & mReturn.Messages.Item(i)
                    Next

                    outError = tmp
                End If

                If mReturn.RefreshState.RefreshFailed Then outError = mReturn.RefreshState.FailReason
                Return True
            Else
                'Returns Value
                outError = mReturn.ErrorText

                Return False
            End If
        End If

    End Function

#End Region
#Region "Write(UI Compliant)"
    ''' <summary>
    ''' Write the Template
    ''' </summary>
    ''' <param name="Form">Form</param>
    ''' <param name="SiteName">Sitename</param>
    ''' <param name="Name">Template Name</param>
    ''' <param name="RefreshLocalCopies">Refresh other users' local copies</param>
    ''' <param name="stfUse">An Instance of StaffList</param>
    ''' <param name="OrigTemplate">An Instance of an Existing Current InUse Template</param>
    ''' <param name="ChangedTemplate">The changed Template to write</param>
    ''' <param name="ReEnableControlsOnSuccess">Option to disable controls on form</param>
    ''' <returns>Returns true or false pertaining to the success of the method</returns>
    Public Function Write(Form As Form, SiteName As String, Name As String, RefreshLocalCopies As Boolean, stfUse As StaffList, ByRef OrigTemplate As Roster, ByRef ChangedTemplate As Roster, Optional ReEnableControlsOnSuccess As Boolean = True) As Boolean

        ModAPIRosterv2_0.CheckForWrite(ChangedTemplate, ChangedTemplate.StartDate)

        If _comodFiles.Access IsNot Nothing AndAlso Not _comodFiles.Access.IsSystemEngineer Then
            Dim sUserName As String = _comodFiles.Access.UserName
        End If

        'Remove all days outside of the template period
        For iRemoveEndDate As Integer = ChangedTemplate.Days.Count - 1 To 0 Step -1

            ' Only days from StartDate to EndDate inclusive are kept, comparing dates without
            ' their time.
            Dim aKey As Date = ChangedTemplate.Days.Items.Keys(iRemoveEndDate).Date

            If aKey < ChangedTemplate.StartDate.Date OrElse aKey > ChangedTemplate.EndDate.Date Then
                ChangedTemplate.Days.Items.Remove(aKey)
            End If

        Next

        Dim mParam As New TemplateRequest
        mParam.SiteName = SiteName
        mParam.TemplateName = Name
        mParam.OriginalRoster = OrigTemplate
        mParam.UpdatedRoster = ChangedTemplate
        mParam.WageLochApi = _comodMain.BridaToAPIv2_0

        'Store the Pay Group once again in case anything changed
        ModAPIRosterv2_0.StoreStaffPayGroupsAndInBudgetColumns(mParam.UpdatedRoster, stfUse, _comodFiles.Groups.At(ChangedTemplate.StartDate))

        'Refresh other Users' Local copies...
        If RefreshLocalCopies Then
            ' Without this, RefreshState keeps its default of New LocalCopyRefresh(False), and
            ' WriteProcess returns no rosters.
            mParam.RefreshState = New LocalCopyRefresh(True)
        End If

        Dim mReturn As TemplateRequest = DoProcess(Form, AddressOf WriteProcess, mParam, "", "", False, ReEnableControlsOnSuccess, False)

        If mReturn Is Nothing Then
            Return False
        End If

        ' A failed write shows the error and leaves OrigTemplate and ChangedTemplate unchanged.
        If Not mReturn.DoRefresh Then
            'Returns Value
            modMessageBox.Show(Form, mReturn.ErrorText, My.Application.Info.AssemblyName)

            Return False
        End If

        ' The caller's rosters are replaced only when a refresh was requested. Otherwise
        ' WriteProcess hands back Nothing for both, and the caller's objects are kept as they are.
        If RefreshLocalCopies Then
            If mReturn.RefreshState.RefreshFailed Then
                ' The write itself succeeded but refreshing local copies failed, so the user is
                ' offered a re-read. Read shows its own error on each failure. The loop repeats
                ' until a read succeeds or the user declines the follow-up prompt. Read assigns
                ' OrigTemplate and ChangedTemplate only on success, so if the user declines they
                ' keep the objects from before the write. True is still returned.
                If PromptForRetry(Form, mReturn.RefreshState.FailReason) Then
                    Do
                        If Read(Form, SiteName, ChangedTemplate.StartDate, ChangedTemplate.EndDate, Name, stfUse, OrigTemplate, ChangedTemplate, ReEnableControlsOnSuccess) Then
                            Exit Do
                        End If
                    Loop While PromptForRetry(Form, StringTable.StringTable.GetMessageText(12992))
                End If
            Else
                'Return the Original Template
                OrigTemplate = mReturn.OriginalRoster

                'Return the updated Template
                ChangedTemplate = mReturn.UpdatedRoster
            End If
        End If

        'Show the messages
        If mReturn.Messages.Count > 0 Then
            Dim tmp As String = ""

            For i As Integer = 0 To mReturn.Messages.Count - 1
                tmp &= If(tmp = "", "", vbNewLine) & mReturn.Messages.Item(i)
            Next

            ' Messages from a successful write are shown together, one per line.
            modMessageBox.Show(Form, tmp, My.Application.Info.AssemblyName)
        End If

        Return True

    End Function
    ''' <summary>
    ''' Runs inside DoProcess. It builds a fresh TemplateRequest as the result, so the request
    ''' passed in is only read from after the update.
    ''' </summary>
    Private Function WriteProcess(ByVal a As _comodLockForm.delUpdatePercentage, ByVal b As TemplateRequest) As TemplateRequest

        Dim mReturn As New TemplateRequest
        'Write the template
        mReturn.DoRefresh = b.WageLochApi.UpdateTemplate(GetAuditDescription(), b.SiteName, b.TemplateName, b.OriginalRoster, b.UpdatedRoster, b.RefreshState, mReturn.Messages, mReturn.ErrorText)

        ' Rosters and the refresh outcome are copied back only when the request asked for a
        ' refresh. Otherwise mReturn keeps Nothing rosters and its default RefreshState.
        If b.RefreshState.DoRefresh Then
            mReturn.OriginalRoster = b.OriginalRoster
            mReturn.UpdatedRoster = b.UpdatedRoster
            mReturn.RefreshState.RefreshFailed = b.RefreshState.RefreshFailed
            mReturn.RefreshState.FailReason = b.RefreshState.FailReason
        End If

        Return mReturn

    End Function

#End Region

#End Region

End Module
End Namespace
