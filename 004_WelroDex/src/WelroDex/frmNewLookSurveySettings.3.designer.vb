Namespace WelroDex
Partial Class frmNewLookSurveySettings
    Inherits frmSurveySettings

End Class
End Namespace
