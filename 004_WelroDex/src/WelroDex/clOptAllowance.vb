Namespace WelroDex
<Serializable()>
Public Class clOptAllowance

    Sub New()
    End Sub
    <Serializable()>
    Public Class Input
        Public OptId As Long
        ''' <summary>
        ''' Bounds such as MinV and MaxV only apply after parsing this text.
        ''' </summary>
        Public Val As String 'Value must be stored as string. Parse for caclulations if number.
    End Class
    ''' <summary>
    ''' The numbers are explicit because serialised data stores the underlying value, so renumbering
    ''' would change how saved prompts read back.
    ''' </summary>
    Enum AllowancePromptType
        Yes_Or_No = 0
        Number_Input = 1
        ' Chosen between two radio buttons; the value ObsaTo's prompt type calls On_Off.
        Radio_Button = 2
    End Enum
    Enum AllowanceVisibility
        Do_Not_Show_When_Clocking = 0
        On_Clock_In = 1
        On_Clock_Out = 2
    End Enum
    Public API_ID As Long
    Public Role As String
    Public UserTxt As String
    Public Ptype As AllowancePromptType
    Public Show As AllowanceVisibility
    Public Grouping As String
    Public InputReqd As Boolean
    Public DefVal As String
    Public MinV As Single
    Public MaxV As Single
    Public Enabled As Boolean
    Public EffFrom As Date
    Public EffTo As Date

End Class
End Namespace
