' Declares the controls and the disposal logic for an email-sending form built on the roster email
' form, plus a group of shared helper functions. Each helper takes an untyped argument, casts it
' with DirectCast, and returns one member or result. This lets callers that hold only an Object
' reach the form's advanced-publishing check box, departments combo and main grid, or the access
' checks. DirectCast throws InvalidCastException when the argument is not the expected type.
Imports System.Collections.Generic
Imports ObsaTo
Imports Renci
Imports MemCompressor

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookEmailSend
    Inherits WelroDex.frmEmailRoster

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the component container throws.
        Try
            ' Components are released only on an explicit Dispose call (disposing True), not from
            ' a finalizer; the Nothing check covers a form whose container was never created.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nbtDone As WelroDex.NewButton
    Friend WithEvents chkShowAdvancedPublishing As WelroDex.NewCheckBox
    Friend WithEvents nlpnlAddNote As System.Windows.Forms.Panel
    Friend WithEvents nltxtMessage As WelroDex.NewTextBox
    Friend WithEvents nlpnlNote As System.Windows.Forms.Panel
    Friend WithEvents nlpbldepts As System.Windows.Forms.Panel
    Friend WithEvents nlchkSelAllorNone As WelroDex.NewCheckBox
    Friend WithEvents nlPnlAttach As System.Windows.Forms.Panel
    Friend WithEvents nlbtnAddAttachment As WelroDex.NewButton
    Friend WithEvents pnlAdvanced As System.Windows.Forms.Panel
    Friend WithEvents pnlEmailDetails As System.Windows.Forms.Panel
    Friend WithEvents nltxtFromEmail As WelroDex.NewTextBox
    Friend WithEvents nlchkBCC As WelroDex.NewCheckBox
    Friend WithEvents pnlSpacer As System.Windows.Forms.Panel
    Friend WithEvents nlchkReadReceipt As WelroDex.NewCheckBox
    Friend WithEvents nlchkMessage As WelroDex.NewGroupCheck
    Friend WithEvents nlGrdMain As WelroDex.NewFlexGrid
    Friend WithEvents nlSplitterMain As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlFort As System.Windows.Forms.Panel
    Friend WithEvents nlchkweekbyweek As WelroDex.NewCheckBox
    Friend WithEvents nlcboroster As WelroDex.NewCombo
    Friend WithEvents scAdvanced As System.Windows.Forms.SplitContainer
    Friend WithEvents nchkSendNoShiftToOtherStaff As WelroDex.NewCheckBox
    Friend WithEvents pnlPayGroupfilter As System.Windows.Forms.Panel
    Friend WithEvents cboPayGroupfilter As WelroDex.NewCombo
    Friend WithEvents lblStaffSelCount As WelroDex.NewLabel

    ''' <summary>
    ''' Until it is assigned, a Date field holds Date.MinValue.
    ''' </summary>
    Private _lastActionTime As Date

    Public PublishedVersionOfRoster As ObsaTo.Core.Roster

    ''' <summary>
    ''' Shared, so every instance of the form sees one reference; it stays Nothing until something
    ''' assigns it.
    ''' </summary>
    Friend Shared Current As frmNewLookEmailSend

    Friend Shared Function GetResourceString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function GetAdvancedPublishingCheckBox(ByVal target As Object) As Object
        ' The target must be this form type; the same cast rule applies to the departments combo
        ' and main grid helpers.
        Return DirectCast(target, frmNewLookEmailSend).chkShowAdvancedPublishing
    End Function

    Friend Shared Function GetDepartmentsCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookEmailSend).cboDepartments
    End Function

    Friend Shared Function GetLoggedInUserIndex(ByVal target As Object) As Integer
        ' Unlike the form helpers, this casts to clAccess, so a form instance passed here fails
        ' the cast.
        Return DirectCast(target, clAccess).LoggedInUserIndex
    End Function

    Friend Shared Function GetMainGrid2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookEmailSend).grdMain
    End Function

    ''' <summary>
    ''' Also expects a clAccess instance and returns whatever its AllDepartmentsAccessible reports.
    ''' </summary>
    Friend Shared Function CanAccessAllDepartments(ByVal access As Object) As Boolean
        Return DirectCast(access, clAccess).AllDepartmentsAccessible()
    End Function

    Friend Shared Function GetWarningColor() As Color
        Return Color.Yellow
    End Function

    ''' <summary>
    ''' The site code is converted with CStr before the lookup, so a numeric code is passed on as
    ''' its string form.
    ''' </summary>
    Friend Shared Function IsRosterRepublishOptional(ByVal siteCode As Object) As Boolean
        Return modRosterPublishing.RosterRepublishOptional(CStr(siteCode))
    End Function
End Class
End Namespace
