Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookLeave
    Inherits frmCombinedLeaveUnavailability

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents nssMain As ClientControls.ButtonListPanel
    Friend WithEvents nlpPending As System.Windows.Forms.Panel
    Friend WithEvents ngrRequests As WelroDex.NewFlexGrid
    Friend WithEvents nlpHistory As System.Windows.Forms.Panel
    Friend WithEvents ngrApprovedDeclined As WelroDex.NewFlexGrid
    Friend WithEvents nbtApprove As WelroDex.NewButton
    Friend WithEvents nbtDecline As WelroDex.NewButton
    Friend WithEvents nbtSetToPending As WelroDex.NewButton
    Friend WithEvents nlpCalendar As System.Windows.Forms.Panel
    Friend WithEvents nlcMain As WelroDex.uctCalendar
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nlpUnavailability As System.Windows.Forms.Panel
    Friend WithEvents ngrUnavailability As WelroDex.NewFlexGrid
    Friend WithEvents nbtCreate As WelroDex.NewButton
    Friend WithEvents nbtEdit As WelroDex.NewButton
    Friend WithEvents nbtDelete As WelroDex.NewButton
    Friend WithEvents nbtFastForward As WelroDex.NewButton
    Friend WithEvents nbtForward As WelroDex.NewButton
    Friend WithEvents nbtBack As WelroDex.NewButton
    Friend WithEvents nbtFastBack As WelroDex.NewButton
    Friend WithEvents nlpStaffList As System.Windows.Forms.Panel
    Friend WithEvents nlgrdStaffOnLeave As WelroDex.NewFlexGrid
    Friend WithEvents nldtLeaveFrom As WelroDex.NewDateTimePicker
    Friend WithEvents nlLblShowLeaveAfter As WelroDex.NewLabel
    Friend WithEvents nlchkShowByDay As WelroDex.NewCheckBox
    Friend WithEvents nlchkExpAllStaff As WelroDex.NewCheckBox
    Friend WithEvents nlbtnrefreshLeave As WelroDex.NewButton
    Friend WithEvents nlbtnPrintStaffOnLeave As WelroDex.NewButton
    Friend WithEvents pnllbl As System.Windows.Forms.Panel
    Friend WithEvents pnlcalNav As System.Windows.Forms.Panel
    Friend WithEvents nllblYear As WelroDex.NewLabel
    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nlbtnPrint As WelroDex.NewButton
    Friend WithEvents nlbtnmoredays As WelroDex.NewButton
    Friend WithEvents nlbtnMoreStaff As WelroDex.NewButton
    Friend WithEvents nlbtnLessStaff As WelroDex.NewButton
    Friend WithEvents nlbtnLessDays As WelroDex.NewButton
    Friend WithEvents nlbtnprintav As WelroDex.NewButton
    Friend WithEvents nlbtnExport As WelroDex.NewButton
    Friend WithEvents nlChkSelectAllRequests As WelroDex.NewCheckBox
    Friend WithEvents nlChkShowOld As WelroDex.NewCheckBox
    Friend WithEvents nrdByDefault As WelroDex.NewRadioButton
    Friend WithEvents NewLabel2 As WelroDex.NewLabel
    Friend WithEvents nrdFromDate As WelroDex.NewRadioButton
    Friend WithEvents nrdName As WelroDex.NewRadioButton
    Friend WithEvents lblDeptRestrictionsInPlace As WelroDex.NewLabel
    Friend WithEvents pnlWrapper As System.Windows.Forms.Panel
    Friend WithEvents pnlDEpt As System.Windows.Forms.Panel
    Friend WithEvents NewLabel3 As WelroDex.NewLabel
    Friend WithEvents cboDepartments As WelroDex.NewCombo
    Friend WithEvents nlChkExcludeUnAvailability As WelroDex.NewCheckBox
    Friend WithEvents nchkExcludeLeaveBooking As WelroDex.NewCheckBox
    Friend WithEvents nlblPubHolKey As WelroDex.NewLabel
End Class
End Namespace
