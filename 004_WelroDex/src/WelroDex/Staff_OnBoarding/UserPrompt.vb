' Describes one onboarding question: its text, kind of input expected, option list, enabled flag,
' display sequence and the employee's answer. Each instance is tagged with a new GUID string as
' its PromptId when it is constructed.
Namespace WelroDex.Staff_OnBoarding
<Serializable()> Public Class UserPrompt
    Public Enum eOnboardingInputTypes
        Text_Input = 0
        No_Input = 1
        [Date] = 2
        True_Or_False = 3
        Option_List = 4
    End Enum

    ''' <summary>
    ''' Backing store for PromptType; the enum value is kept here as a String and converted on every
    ''' get and set.
    ''' </summary>
    Private mPromptType As String

    Public Property PromptEnabled As Boolean
    Public Property PromptSequence As Integer

    Public Property Prompt As String
    Public Property PromptType As eOnboardingInputTypes
        Get
            Return mPromptType
        End Get
        Set(ByVal value As eOnboardingInputTypes)
            mPromptType = value
        End Set
    End Property

    Public Property InputLength As Integer
    Public Property OptionList As String
    Public Property EmployeeResponse As String

    Public Property PromptId As String


    Sub New()
        PromptId = ""
        PromptEnabled = True
        PromptSequence = 0
        Prompt = ""
        PromptType = eOnboardingInputTypes.Text_Input
        InputLength = 0
        EmployeeResponse = ""

        PromptId = Guid.NewGuid.ToString

    End Sub

    ''' <summary>
    ''' Starts from the same defaults as the parameterless constructor, then overwrites
    ''' PromptEnabled and PromptType with the arguments; InputLength and PromptSequence stay 0 until
    ''' the caller changes them.
    ''' </summary>
    Sub New(ByVal Prompt As String, ByVal PromptEnabled As Boolean, ByVal OptionList As String, ByVal PromptType As eOnboardingInputTypes)
        PromptId = ""
        Me.PromptEnabled = True
        Me.PromptSequence = 0
        Me.Prompt = Prompt
        Me.PromptType = eOnboardingInputTypes.Text_Input
        InputLength = 0
        Me.OptionList = OptionList
        Me.PromptEnabled = PromptEnabled
        Me.PromptType = PromptType
        EmployeeResponse = ""


        PromptId = Guid.NewGuid.ToString

    End Sub

End Class
End Namespace
