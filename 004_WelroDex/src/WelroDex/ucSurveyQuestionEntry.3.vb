' Declares handler signatures for adding and removing sub-questions, each passing the calling
' entry control, its parent survey question and an item string.
Namespace WelroDex
Partial Public Class ucSurveyQuestionEntry
    Inherits System.Windows.Forms.UserControl

    Public Delegate Sub AddSubQuestionEventHandler(CallingControl As ucSurveyQuestionEntry, ForParent As Surveys.SurveyQuestion, Item As String)
    ''' <summary>
    ''' Takes the same parameters as the add handler, so only the delegate type tells the two
    ''' actions apart.
    ''' </summary>
    Public Delegate Sub RemoveSubQuestionEventHandler(CallingControl As ucSurveyQuestionEntry, ForParent As Surveys.SurveyQuestion, Item As String)
End Class
End Namespace
