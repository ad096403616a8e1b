Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits Form

    Partial Friend NotInheritable Class ApiSaveState
        Public FlareId As Long
        Public Created As Boolean
        Public ErrorMessage As String
        Public Message As String
        Public Context As frmStaffEdit_API.ApiLookupState

        Friend Sub RunOnboardingSteps()
            ' Staff records change and the list is saved only when BeginFlareOnboarding returns
            ' True. Otherwise nothing is changed or written.
            If _comodMain.BridaToAPIv2_0.BeginFlareOnboarding(_comodMain.UseFlareSandbox, Context.OwnerForm._siteKey, Context.OriginalStaff.Items(Context.StaffIndex).Code, Context.OriginalStaff.Items(Context.StaffIndex).FirstName, Context.OriginalStaff.Items(Context.StaffIndex).Surname, Context.OriginalStaff.Items(Context.StaffIndex).Email, Context.OwnerForm.GetFlareEmploymentBasis(), _comodFiles.GarviDex.FinishOnboardingAndSendWelcomeEmail, FlareId, Created, ErrorMessage, Message) Then
                ' These changes go to the OriginalStaff item, not EditedStaff, and only under the
                ' current site's key.
                Context.OriginalStaff.Items(Context.StaffIndex).SiteInfo(Context.OwnerForm._siteKey).FlareId = FlareId
                Context.OriginalStaff.Items(Context.StaffIndex).SiteInfo(Context.OwnerForm._siteKey).Onboarding = OnboardingStatus.ONBOARDED
                ' The save comes after both site fields are set, so the written list includes
                ' them.
                _comodSerialise.WriteStaffAPI2_0(Context.OwnerForm, Context.OwnerForm._siteKey, False, Context.EditedStaff, Context.OriginalStaff, True, True)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' The staff lists read for the onboarding check and the index of the person found in them,
    ''' shared by the save and message states that run the onboarding call off the UI thread.
    ''' </summary>
    Friend NotInheritable Class ApiLookupState
        Public OwnerForm As frmStaffEdit_API
        Public EditedStaff As ObsaTo.Core.StaffList
        Public OriginalStaff As ObsaTo.Core.StaffList
        Public StaffIndex As Integer = -1

        Public Sub New(other As frmStaffEdit_API.ApiLookupState)
            If other Is Nothing Then
                Return
            End If
            OwnerForm = other.OwnerForm
            EditedStaff = other.EditedStaff
            OriginalStaff = other.OriginalStaff
            StaffIndex = other.StaffIndex
        End Sub
    End Class

    Partial Friend NotInheritable Class ApiSaveState
        Public Status As String

        ''' <summary>
        ''' As ApiMessageState: Context is not copied, and Nothing leaves every field at its default.
        ''' </summary>
        Public Sub New(other As frmStaffEdit_API.ApiSaveState)
            If other Is Nothing Then
                Return
            End If
            FlareId = other.FlareId
            Created = other.Created
            ErrorMessage = other.ErrorMessage
            Message = other.Message
            Status = other.Status
        End Sub
    End Class

    Friend NotInheritable Class ApiMessageState
        Public FlareId As Long
        Public Created As Boolean
        Public ErrorMessage As String
        Public StatusMessage As String
        Public Context As frmStaffEdit_API.ApiLookupState

        ''' <summary>
        ''' Context is not copied, so a copy has no Context until one is assigned, and must get one
        ''' before RunNonPayrollOnboarding. Passing Nothing leaves every field at its default.
        ''' </summary>
        Public Sub New(other As frmStaffEdit_API.ApiMessageState)
            If other Is Nothing Then
                Return
            End If
            FlareId = other.FlareId
            Created = other.Created
            ErrorMessage = other.ErrorMessage
            StatusMessage = other.StatusMessage
        End Sub

        Friend Sub RunNonPayrollOnboarding()
            If _comodMain.BridaToAPIv2_0.BeginFlareOnboarding(_comodMain.UseFlareSandbox, Context.OwnerForm._siteKey, Context.OriginalStaff.Items(Context.StaffIndex).Code, Context.OriginalStaff.Items(Context.StaffIndex).FirstName, Context.OriginalStaff.Items(Context.StaffIndex).Surname, Context.OriginalStaff.Items(Context.StaffIndex).Email, Context.OwnerForm.GetFlareEmploymentBasis(), _comodFiles.GarviDex.FinishOnboardingAndSendWelcomeEmail, FlareId, Created, ErrorMessage, StatusMessage) Then
                ' The non-payroll flag is cleared along with the onboarding fields, so one save
                ' stores all three.
                Context.OriginalStaff.Items(Context.StaffIndex).IsNonPayroll = False
                Context.OriginalStaff.Items(Context.StaffIndex).SiteInfo(Context.OwnerForm._siteKey).FlareId = FlareId
                Context.OriginalStaff.Items(Context.StaffIndex).SiteInfo(Context.OwnerForm._siteKey).Onboarding = OnboardingStatus.ONBOARDED
                _comodSerialise.WriteStaffAPI2_0(Context.OwnerForm, Context.OwnerForm._siteKey, False, Context.EditedStaff, Context.OriginalStaff, True, True)
            End If
        End Sub
    End Class

    Public Interface iParent
        Function ExtCheckUpdateOK(FullSiteName As String, FullName As String, Creating As Boolean) As String
    End Interface

    ''' <summary>
    ''' The number format the accrual figures are shown in; the accrual rounding adds its zeros after
    ''' it. The printed accrual lists use the same text.
    ''' </summary>
    Private Shared ReadOnly sFORMATASDECIMAL As String = StringTable.StringTable.GetMessageText(5330)

    ''' <summary>
    ''' Sends the saved staff member to the portal, so a changed name, email or mobile-clock access
    ''' shows there. Runs on a background thread; a failure leaves the next full sync to catch up.
    ''' </summary>
    Private Sub UpdatePortalStaff()
        Dim resultText As String = ""
        Try
            modSportal.Send_UpdateIndividualStaffForSportal(_siteKey, mStaffMemberToChange, resultText)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The template strips ask for a backup before each change; this form keeps no undo copies, so
    ''' there is nothing to save.
    ''' </summary>
    Private Sub api(ByVal sender As Object, ByVal e As Object)
    End Sub


    ''' <summary>
    ''' A tab page added back after the form was skinned (a pay group change re-adds the accruals
    ''' tab) takes the form's skin like the tabs that were there when it opened; the form keeps
    ''' its size and place.
    ''' </summary>
    Private Sub InvokeHelperAction()
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, False)
    End Sub
End Class
End Namespace
