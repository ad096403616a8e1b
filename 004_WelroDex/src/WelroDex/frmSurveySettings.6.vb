' Adds a handler signature to the partial form: a delegate whose only argument is a C1FlexGrid.
Namespace WelroDex
Partial Public Class frmSurveySettings
    Inherits System.Windows.Forms.Form

    Public Delegate Sub GridLoadedEventHandler(ByVal grdQuestions As C1.Win.C1FlexGrid.C1FlexGrid)
End Class
End Namespace
