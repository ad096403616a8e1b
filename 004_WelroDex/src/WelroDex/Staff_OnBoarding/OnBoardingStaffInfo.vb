' Holds one staff member's onboarding record as a serializable data object: personal, bank, tax
' and super details, the onboarding status, and a record of the welcome and payroll emails. Nearly
' all members are plain auto-properties. The two declaration attachments are file stores created
' on first read. Their folder path comes from SiteCode and EmployeeEmail, so set both before
' reading either attachment.
Imports System.Web.Security
Imports WelroDex.staff_new

Namespace WelroDex.Staff_OnBoarding
    ''' <summary>
    ''' All three properties start as empty strings rather than Nothing.
    ''' </summary>
    <Serializable()>
    Public Class xOnBoardingEmailAttachment
        Public Property FileName As String = ""
        Public Property OriginalFileName As String = ""
        Public Property File As String = ""
    End Class

    <Serializable()>
    Public Class OnBoardingStaffInfo
        ''' <summary>
        ''' The values are numbered explicitly from 0 to 5 in workflow order.
        ''' </summary>
        Public Enum eOnboardingStatus
            Pending = 0
            Sent_To_Employee = 1
            Being_Edited_By_Employee = 2
            Completed_By_Employee = 3
            Sent_To_Payroll = 4
            Finalised = 5
        End Enum

        Private _SiteCode As String

        ''' <summary>
        ''' Builds the path from the SiteCode argument rather than the stored SiteCode, plus
        ''' EmployeeEmail with invalid path characters removed. For example, site "ABC" gives
        ''' "handbook/ABC/" followed by the cleaned email.
        ''' </summary>
        Public Function VirtualPathForStorage(ByVal SiteCode As String) As String
            Dim SU As New ebutils
            Return "handbook/" & SiteCode & "/" & SU.RemoveInvalidPathNameChars(EmployeeEmail)
        End Function

        'moved here 29102021
        Public Property ExternalPayrollCode As String

        '6 April 2019 allow Punch/Roster Integration to check by staff code
        Public Property StaffCode As String

        Public Property FirstName As String
        Public Property Surname As String
        Public Property DOB As Date
        Public Property StartDate As Date


        Public Property NonPayrollStaff As Boolean

        Public Property Bank1_BSB As String
        Public Property Bank1_AccountNumber As String
        Public Property Bank1_FixedAmount As Single

        Public Property Bank2_BSB As String
        Public Property Bank2_AccountNumber As String
        Public Property Bank2_FixedAmount As Single

        Public Property HasTFN As Boolean
        Public Property TFN As String

        Public Property SuperFundName As String
        Public Property SuperFundID As String
        Public Property SuperFundMemberNumber As String


        'NexGEN 

        Public Property NOKContactInfo As OnBoardingConfig.OnBoardingContactInfo


        '19 June 2018
        Public Property PayGroup As String
        '25 Mar 2019
        Public Property DefaultDepartment As String

        ''' <summary>
        ''' A new record reads as Pending, because Pending is 0, the enum's default value.
        ''' </summary>
        Public Property OnBoardingStatus As eOnboardingStatus

        Public Property PinCode As String

        Public Property WelcomeEmailSent As Boolean
        ''' <summary>
        ''' Until a date is assigned, this holds Date's default value, DateTime.MinValue.
        ''' </summary>
        Public Property WelcomeEmailSentOn As DateTime
        Public Property PayrollEmailSent As Boolean
        Public Property PayrollEmailSentOn As DateTime

        Public Property WelcomeEmailHTML As String
        Public Property PayRollEmailHTML As String


        Public Property WelcomeEmailSentToEmail As String
        Public Property PayRollEmailSentToEmail As String

        Public Property WelcomeEmailSentToEmailPerson As String
        Public Property PayRollEmailSentToEmailPerson As String

        'NexGEN 17 Sep 2022
        Public Property SiteCode As String
            Get
                Return _SiteCode
            End Get
            Set(value As String)
                ' Trims the value on assignment, so " ABC " is stored as "ABC". Assigning Nothing
                ' throws, because Trim is called on it.
                _SiteCode = value.Trim
            End Set
        End Property

        ''NexGEN 18 Oct 2022

        Public Property DisplayName As String
        Public Property MobileNumber As String
        Public Property EmployeeEmail As String
        Public Property Gender As String
        Public Property Address As String
        Public Property HomePhNumber As String
        Public Property TfnSet As Boolean
        Public Property HasSFN As Boolean
        Public Property SFN As String
        Public Property SfnSet As Boolean


        Public Property Employee_Client_Prompts As UserPromptSections


        Private _TFNAtt As SportalFileStore

        Public Property TFNDeclarationAttachment As SportalFileStore
            Get
                ' Creates the store on first read from the current SiteCode and EmployeeEmail.
                ' Changing either value later does not move a store that already exists. Setting
                ' Nothing makes the next read create a new store.
                If _TFNAtt Is Nothing Then
                    _TFNAtt = New SportalFileStore(SiteCode, VirtualPathForStorage(SiteCode))
                End If
                Return _TFNAtt
            End Get
            Set(value As SportalFileStore)
                _TFNAtt = value
            End Set
        End Property

        Private _SFNAtt As SportalFileStore

        Public Property SFNDeclarationAttachment As SportalFileStore
            Get
                ' Built the same way as the TFN attachment, so both stores use the same folder
                ' path.
                If _SFNAtt Is Nothing Then
                    _SFNAtt = New SportalFileStore(SiteCode, VirtualPathForStorage(SiteCode))
                End If
                Return _SFNAtt
            End Get
            Set(value As SportalFileStore)
                _SFNAtt = value
            End Set
        End Property

        Public Property DoNotSendToCentralisedPayroll As Boolean

    End Class
End Namespace
