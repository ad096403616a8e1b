Namespace WelroDex.Staff_OnBoarding
''' <summary>
''' Per-site onboarding settings: which staff, next-of-kin, bank, tax and super details to collect,
''' how ATO forms are handled, and the site's contacts and email content.
''' </summary>
<System.Serializable()> _
Public Class OnBoardingConfig


    Public Property SiteCode As String = ""
    ''' <summary>
    ''' Starts as an empty list in either constructor, but the setter can still replace it with
    ''' Nothing.
    ''' </summary>
    Public Property Site_Contacts As New List(Of OnBoardingContactInfo)
    Public Property Collect_StaffName As Boolean = True
    Public Property Collect_StaffDOB As Boolean = True
    Public Property Collect_StaffAddress As Boolean = True
    Public Property Collect_StaffEmail As Boolean = True
    Public Property Collect_StaffMobile As Boolean = True
    Public Property Collect_StaffHomeNo As Boolean = True
    Public Property Collect_NOK As Boolean = True
    ''' <summary>
    ''' Each next-of-kin field flag defaults to True on its own; nothing in this class ties them to
    ''' Collect_NOK.
    ''' </summary>
    Public Property Collect_NOK_Name As Boolean = True
    Public Property Collect_NOK_Address As Boolean = True
    Public Property Collect_NOK_Mobile As Boolean = True
    Public Property Collect_NOK_HomeNo As Boolean = True
    Public Property Collect_BankDetails As Boolean = True
    Public Property Collect_TaxDetails As Boolean = True
    ''' <summary>
    ''' Kept separate from Collect_TaxDetails, so tax details can be collected while no ATO form is
    ''' offered.
    ''' </summary>
    Public Property ATOTFNFormaction As eATOFormActions = eATOFormActions.NoATOFormOffered
    Public Property Collect_SuperDetails As Boolean = True
    Public Property ATOSuperFormAction As eATOFormActions = eATOFormActions.NoATOFormOffered

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Only SiteCode is set here; every other property keeps its initializer default, as it does
    ''' with the parameterless constructor.
    ''' </summary>
    Public Sub New(ByVal SiteCode As String)
        Me.SiteCode = SiteCode
    End Sub

    Public Property Site_RecommendedSuperFundName As String = ""
    Public Property Site_RecommendedSuperFundName_URL As String = ""
    Public Property Site_RecommendedSuperFundNumber As String = ""
    Public Property Site_Welcome_email_HTML As String = ""

    Public Property Centralised_Payroll_Contact As OnBoardingContactInfo = New OnBoardingContactInfo
    Public Property Centralised_Payroll_Email_HTML As String = ""
    Public Property SendPayrollNotificationEmail As Boolean = False
    Public Property ReplyToEmail As String = ""

    Public Property SiteName As String = ""

    Public Property ClientPrompts As UserPromptSections = New UserPromptSections
    Public Property ClientPromptsEnabled As Boolean = False

    Private _listOfStandardEmailAttachments As List(Of SportalFileStore)

    Public Property ListOfStandardEmailAttachments As List(Of SportalFileStore)
        Get
            ' Lazily replaces Nothing with an empty list, so readers never get Nothing, even after
            ' the setter was given Nothing.
            If _listOfStandardEmailAttachments Is Nothing Then
                _listOfStandardEmailAttachments = New List(Of SportalFileStore)
            End If
            Return _listOfStandardEmailAttachments
        End Get
        Set(ByVal value As List(Of SportalFileStore))
            _listOfStandardEmailAttachments = value
        End Set
    End Property

    <System.Serializable()> _
    Public Class OnBoardingContactInfo


        Public Property Contactname As String
        Public Property ContactEmail As String
        Public Property ContactMobile As String
        Public Property ContactPhoneNumber As String
        Public Property ContactAddress As String
        Public Property ContactRelationship As String

    End Class

    <Serializable()> _
    Public Enum eATOFormActions

        ''' <summary>
        ''' Zero is the enum's default, so an unassigned action reads as no form offered.
        ''' </summary>
        NoATOFormOffered = 0
        PrintAndBringIn = 1
        UploadScannedForm = 2

    End Enum


    Public Enum eUpdateactions
        ''' <summary>
        ''' Numbering starts at 1, so an unassigned value (0) matches neither Save nor Delete.
        ''' </summary>
        Save = 1
        Delete = 2
    End Enum


End Class

End Namespace
