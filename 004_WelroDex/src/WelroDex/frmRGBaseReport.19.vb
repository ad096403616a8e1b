' Declares delegate signatures that the report form can use for its grid-loaded, report-ready and
' tab-selection events.
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

#Region " Events "

    Public Delegate Sub GridLoadedEventHandler(ByVal Sender As Object, ByVal e As EventArgs)
    Public Delegate Sub ReportReadyEventHandler()
    ''' <summary>
    ''' Carries only the selected tab index, unlike the sender-and-args shape of
    ''' GridLoadedEventHandler.
    ''' </summary>
    Public Delegate Sub TabSelectionChangedEventHandler(ByVal SelectedTabIndex As Integer)

#End Region

End Class
End Namespace
