Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookTimesheet_API
    Inherits System.Windows.Forms.Form
    Implements _comodMain.iSubmitTimesheetForm
    Implements INewLookTimesheet

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If _components IsNot Nothing Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents ngrSubmit As WelroDex.NewDataGridView
    Friend WithEvents NewLabel5 As WelroDex.NewLabel
    Friend WithEvents pnlCalc As System.Windows.Forms.Panel
    Friend WithEvents npbCalc As WelroDex.NewProgressBar
    Friend WithEvents nbtMarkAlreadySent As WelroDex.NewButton
    Friend WithEvents nbtPrint As WelroDex.NewButton
    Friend WithEvents nbtAdjustments As WelroDex.NewButton
    Friend WithEvents nbtViewCalcs As WelroDex.NewButton
    Friend WithEvents nlbBack As WelroDex.NewButton
    Friend WithEvents nbtSubmit As WelroDex.NewButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlPreSubmit As System.Windows.Forms.Panel
    Friend WithEvents pnlEndOfDay As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents nlbClose As WelroDex.NewButton
    Friend WithEvents nbtPreSubmit As WelroDex.NewButton
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents NewLabel1 As WelroDex.NewLabel
    Friend WithEvents nlbFinalise As WelroDex.NewButton
    Friend WithEvents nbtLockDay As WelroDex.NewButton
    Friend WithEvents nbtReset As WelroDex.NewButton
    Friend WithEvents pnlBelowTop As System.Windows.Forms.Panel
    Friend WithEvents nltxtSearch As WelroDex.NewTextBox
    Friend WithEvents nckFlipTimes As WelroDex.NewCheckBox
    Friend WithEvents nraShowAll As WelroDex.NewRadioButton
    Friend WithEvents nraHideUnpaid As WelroDex.NewRadioButton
    Friend WithEvents nraOnlyShowExceptions As WelroDex.NewRadioButton
    Friend WithEvents nlcboSort As WelroDex.NewCombo
    Friend WithEvents NewLabel2 As WelroDex.NewLabel
    Friend WithEvents nlbTotalHours As WelroDex.NewLabel
    Friend WithEvents nlbTotalCost As WelroDex.NewLabel
    Friend WithEvents scrDays As ClientControls.ButtonListPanel
    Friend WithEvents nlchkShowCostPerShift As WelroDex.NewCheckBox
    Friend WithEvents pnlSales As System.Windows.Forms.Panel
    Friend WithEvents nlbtnReloadSales As WelroDex.NewButton
    Friend WithEvents nlbSales As WelroDex.NewLabel
    Friend WithEvents ndgSales As WelroDex.NewDataGridView
    Friend WithEvents pnlAccruals As System.Windows.Forms.Panel
    Friend WithEvents NewLabel7 As WelroDex.NewLabel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents nllblAccrual As WelroDex.NewLabel
    Friend WithEvents pnlNotes As System.Windows.Forms.Panel
    Friend WithEvents NewLabel3 As WelroDex.NewLabel
    Friend WithEvents ntbNotes As WelroDex.NewTextBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents nbtSavePreSub As WelroDex.NewButton
    Friend WithEvents nckHideEmptyRows As WelroDex.NewCheckBox
    Friend WithEvents nlbWagePcntTxt As WelroDex.NewLabel
    Friend WithEvents nlblWageSalesPcnt As WelroDex.NewLabel
    Friend WithEvents nlbAllVC As WelroDex.NewButton
    Friend WithEvents nckHideEmptyCols As WelroDex.NewCheckBox
    Friend WithEvents nlbFinaliseAll As WelroDex.NewButton
    Friend WithEvents nckHideManualCols As WelroDex.NewCheckBox
    Friend WithEvents nbtLoadTravel As WelroDex.NewButton
    Friend WithEvents nbtUndo As WelroDex.NewButton
    Friend WithEvents nbtRedo As WelroDex.NewButton
    Friend WithEvents nbtSave As WelroDex.NewButton
    Friend WithEvents nbtEditTravel As WelroDex.NewButton
    Friend WithEvents nlbSalesTotal As WelroDex.NewLabel

    Private StartDate As Date
    Private EndDate As Date
    Private SelectedDate As Date
    Private _timesheetSource As DataSources.NewLookEndOfDayForm
    Private _isReadOnly As Boolean
    Private PrimaryPayDetails As ObsaTo.Core.PayDetails
    Private SecondaryPayDetails As ObsaTo.Core.PayDetails
    Private _payGroup As clGroups.clPayGroup
    Private _clockTimes As ObsaTo.Core.ClockTimes
    Private _startClockTimes As clClockTimes
    Private _endClockTimes As clClockTimes
    Private _firstDay As ObsaTo.Core.Roster.Day
    Private _lastDay As ObsaTo.Core.Roster.Day
    Private _roster As ObsaTo.Core.Roster
    Private _previousTimesheet As ObsaTo.Core.Timesheet
    Private _isEditable As Boolean
    Private _needsCloseHandler As INewLookTimesheet.NeedsCloseEventHandler
    Friend Shared Instance As frmNewLookTimesheet_API
End Class
End Namespace
