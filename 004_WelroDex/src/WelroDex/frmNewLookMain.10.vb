' Roster-grid handlers for the main form: opens help, runs roster checks under a shared lock, and
' keeps one line button selected.
Imports System.Data.SqlClient
Imports WelroDex.modEnums
Imports WelroDex.SharedItems.modEnums
Imports System.Net.Mail
Imports C1.Win.C1FlexGrid
Imports System.ServiceModel
Imports WelroDex.SharedItems
Imports WelroDex.Models
Imports WelroDex.Helpers
Imports System.Web.Script.Serialization
Imports System.Data.DataRowExtensions
Imports System.IO.Compression

Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

#Region "Roster Grid Custom Code"
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Process.Start(getGlobalResourceString(6247))
    End Sub

    Public Sub CheckAutoSaveRosterStatus()
        SyncLock Global.App.RosterHelpers.[SyncLock]
            ' The ElseIf chain runs normal, rotating, then template, and stops at the first False,
            ' so later types are skipped and the form closes while the lock is held.
            If Not ProcessRosterSelection(enumRosterType.NORMAL_ROSTER) Then
                CloseForm2(Me)
            ElseIf Not ProcessRosterSelection(enumRosterType.ROTATING_ROSTER) Then
                CloseForm2(Me)
            ElseIf Not ProcessRosterSelection(enumRosterType.TEMPLATE) Then
                CloseForm2(Me)
            End If
        End SyncLock
    End Sub

    Public Sub SetSelected(ByRef SelectedButton As NewLineButton)
        ' Only direct children of the form are cleared, so buttons nested in containers keep their
        ' state.
        For Each b As Object In Me.Controls
            If TypeOf b Is NewLineButton Then
                CType(b, NewLineButton).Selected = False
            End If
        Next
        ' This is set after the loop so the chosen button ends selected.
        SelectedButton.Selected = True
    End Sub

#End Region

End Class
End Namespace
