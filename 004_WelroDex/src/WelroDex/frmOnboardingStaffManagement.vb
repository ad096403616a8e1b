Imports System.Data.SqlClient
Imports WelroDex.Staff_OnBoarding
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports WelroDex.clsTraining
Imports ObsaTo.Core
Imports WelroDex.uBridaTo
Imports Renci.SshNet
Imports System.ServiceModel
Imports ObsaTo

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOnboardingStaffManagement
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose call; a finalizer pass must not
            ' touch other managed objects.
            If disposing Then
                ' The container is Nothing when the designer added no components that need one, so
                ' it is checked before use.
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            ' Sits in Finally so the base Form releases its window handle and resources even if
            ' disposing a component throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Other forms subscribe with AddHandler; it does nothing unless a handler is attached.
    ''' </summary>
    Public Event InformationChanged As InformationChangedEventHandler
    Private _onBoardingConfig As OnBoardingConfig


    Private _staff As clStaff
    Private _staffExt As clStaffExt

    Private _originalStaff As clStaff
    Private _originalStaffExt As clStaffExt

    Private _selectedEntry As clStaff.Entry
    Private _selectedStaffItem As StaffListItem
    Private _staffList As StaffList
    Private _staffListCache As StaffList
End Class
End Namespace
