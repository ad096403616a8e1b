' Builds the survey print form, then pairs each designer control with its nl-prefixed counterpart
' through shared helpers, using a settings-copy call for the answers grid.
Namespace WelroDex
Public Class frmNewLookSurveyPrint

    ''' <summary>
    ''' The helper calls must follow InitializeComponent, because the controls they receive are
    ''' created there and would still be Nothing before it.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AppSettings.ControlHelpers.ReplaceControl(dtFromDate, nlDTFromDate)
        AppSettings.ControlHelpers.ReplaceControl(dtToDate, nlDtToDate)
        AppSettings.ControlHelpers.ReplaceControl(btnRefresh, nlbtnRefresh)
        AppSettings.ControlHelpers.ReplaceControl(btnClose, nlBtnClose)
        AppSettings.ControlHelpers.ReplaceControl(btnPrint, nlbtnPrint)
        AppSettings.ControlHelpers.ReplaceControl(btnExport, nlbtnExport)
        AppSettings.ControlHelpers.CopyFlexGridSettings(grdAnswers, nlgrdAnswers, True)
        AppSettings.ControlHelpers.ReplaceControl(cmbsurveys, nlcmbsurveys)
        AppSettings.ControlHelpers.ReplaceControl(btnEmailResponses, nlbtnEmailResponses)
        AppSettings.ControlHelpers.ReplaceControl(chkGroupBySRDate, nlchkGroupBySname)
    End Sub
End Class
End Namespace
