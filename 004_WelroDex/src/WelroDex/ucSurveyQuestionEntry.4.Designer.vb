Namespace WelroDex
Partial Class ucSurveyQuestionEntry
    Inherits System.Windows.Forms.UserControl

End Class
End Namespace
