Namespace WelroDex
Partial Public Class frmNewLookSurveySettings
    Inherits frmSurveySettings

End Class

End Namespace
