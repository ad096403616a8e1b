' Groups onboarding prompts under a section heading and holds them in a list keyed by each
' prompt's PromptId. Prompts enter through the AddPrompt overloads and leave through the
' RemovePrompt overloads, and all of them work on that key. Adding a prompt whose PromptId is
' already stored therefore replaces the stored prompt.
Imports System.Xml.Serialization
Imports MemCompressor

Namespace WelroDex.Staff_OnBoarding
<Serializable()> Public Class UserPromptSection
    Public Property SectionText As String
    Public Property SectionEnabled As Boolean
    Public Property SectionColumns As Integer

    Public Property UserPrompts As clUnSortedList(Of String, UserPrompt)
    Public Property SectionId As String
    Friend Property SectionOrder As Integer

    Sub New()
        SectionId = ""
        Dim g As Guid = Guid.NewGuid
        SectionId = g.ToString
        SectionOrder = 1
        UserPrompts = New clUnSortedList(Of String, UserPrompt)
        SectionText = ""
        SectionEnabled = True
        SectionColumns = 1
    End Sub

    Sub New(ByVal SectionText As String)
        SectionId = ""
        UserPrompts = New clUnSortedList(Of String, UserPrompt)
        Me.SectionText = ""
        Dim g As Guid = Guid.NewGuid
        SectionId = g.ToString
        SectionColumns = 1
        SectionOrder = 1
        Me.SectionText = SectionText
        SectionEnabled = True
    End Sub

    ''' <summary>
    ''' Inserts a placeholder only when the key is new, then assigns through the key, so the same
    ''' call both adds and replaces; the passed prompt's PromptSequence is left unchanged.
    ''' </summary>
    Sub AddPrompt(ByVal UserPrompt As UserPrompt)
        If UserPrompts.ContainsKey(UserPrompt.PromptId) = False Then
            UserPrompts.Add(UserPrompt.PromptId, Nothing)
        End If

        UserPrompts(UserPrompt.PromptId) = UserPrompt

    End Sub

    Sub RemovePrompt(ByVal UserPrompt As UserPrompt)
        If UserPrompts.ContainsKey(UserPrompt.PromptId) = True Then
            UserPrompts.Remove(UserPrompt.PromptId)
        End If
    End Sub

    Sub RemovePrompt(ByVal PromptID As String)
        If UserPrompts.ContainsKey(PromptID) = True Then
            UserPrompts.Remove(PromptID)
        End If
    End Sub

    ''' <summary>
    ''' The new prompt always carries a fresh GUID key, so it is appended and gets a PromptSequence
    ''' equal to the count after adding: with two prompts already stored, it becomes 3.
    ''' </summary>
    Sub AddPrompt(ByVal Prompt As String, ByVal PromptEnabled As Boolean, ByVal OptionList As String, ByVal PromptType As UserPrompt.eOnboardingInputTypes)
        Dim op As New UserPrompt(Prompt, PromptEnabled, OptionList, PromptType)
        If UserPrompts.ContainsKey(op.PromptId) = False Then
            UserPrompts.Add(op.PromptId, Nothing)
            op.PromptSequence = UserPrompts.Count
        End If

        UserPrompts(op.PromptId) = op

    End Sub

End Class

End Namespace
