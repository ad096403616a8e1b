Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookSettingsGeneral
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents NewTitleBar1 As NewTitleBar
    Friend WithEvents nckShowSurnamesFirst As NewCheckBox
    Friend WithEvents nckEnableSearching As NewCheckBox
    Friend WithEvents nckEnterTimesManually As NewCheckBox
    Friend WithEvents NewLabel1 As NewLabel
    Friend WithEvents nudMinSplitLength As NewNumericUpDown
    Friend WithEvents NewLabel2 As NewLabel
    Friend WithEvents nckTrackWagePcnt As NewGroupCheck
    Friend WithEvents nckWagePcntByDept As NewCheckBox
    Friend WithEvents nraGP As NewRadioButton
    Friend WithEvents nraSales As NewRadioButton
    Friend WithEvents nckHighlightWagePcnt As NewGroupCheck
    Friend WithEvents nudWagePcnt As NewNumericUpDown
    Friend WithEvents nckDisplayClockNotes As NewGroupCheck
    Friend WithEvents nudClockNotesSecs As NewNumericUpDown
    Friend WithEvents nbtDone As NewButton
    Friend WithEvents nbtCancel As NewButton
    Friend WithEvents nckDepartments As NewCheckBox
    Friend WithEvents nckLateMessage As NewGroupCheck
    Friend WithEvents nudLateMessage As NewNumericUpDown
    Friend WithEvents nckLegacyLook As NewCheckBox
    Friend WithEvents nckQualifications As NewCheckBox
    Friend WithEvents ntbReplyTo As NewTextBox
    Friend WithEvents NewLabel20 As NewLabel
    Friend WithEvents nlRBResize As NewGroupCheck
    Friend WithEvents nlRB As NewButton
    Friend WithEvents nlRBDefault As NewButton
    Friend WithEvents nlRBWidthMinus As NewButton
    Friend WithEvents nlRBFontPlus As NewButton
    Friend WithEvents nlRBFontMinus As NewButton
    Friend WithEvents nlRBWidthPlus As NewButton
    Friend WithEvents nlbtnUpdateSportal As NewButton
    Friend WithEvents nlchkEnableMobileProximityCheck As NewCheckBox
    Friend WithEvents nbtPortalSetup As NewButton
    Friend WithEvents nchkShowClocktimes As NewCheckBox
    Friend WithEvents nchkShowPaidTimes As NewCheckBox
    Friend WithEvents pnlPureAPIOnly As System.Windows.Forms.GroupBox
    Friend WithEvents nckEnableOnboarding As NewCheckBox
    Friend WithEvents pnlControls As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents nlchkMobileClockingByDefault As NewCheckBox
    Friend WithEvents TipInfo As System.Windows.Forms.ToolTip

#Region "Private variables"

    Private _previousUserSettings As ObsaTo.Core.UserSettings
    Private _currentUserSettings As ObsaTo.Core.UserSettings
    Private _mainForm As frmNewLookMain

    Private _aaaModeEnabled As Boolean

#End Region

End Class
End Namespace
