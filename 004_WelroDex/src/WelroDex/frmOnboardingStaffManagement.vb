' Partial form class for managing onboarding staff, holding its disposal logic, its editing state
' and a set of shared helper members. The state keeps working and original copies of a staff
' record and its extended record, plus a selected entry, a selected list item and a staff list
' with a cached copy. Most shared helpers take an Object target, cast it with DirectCast to one
' specific type, and read or write a single member. The others forward to modules elsewhere in the
' program. A target of the wrong type throws InvalidCastException.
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
        ' Try/Finally makes sure the base Dispose still runs if releasing the component container
        ' throws.
        Try
            ' Managed components are released only when disposing is True. The base call below
            ' runs in both cases.
            If disposing Then
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Public Event InformationChanged As InformationChangedEventHandler
    Private _onBoardingConfig As OnBoardingConfig


    Private _staff As clStaff
    Private _staffExt As clStaffExt

    ''' <summary>
    ''' These are separate fields from _staff and _staffExt, so two versions of each record can be
    ''' held at once.
    ''' </summary>
    Private _originalStaff As clStaff
    Private _originalStaffExt As clStaffExt

    Private _selectedEntry As clStaff.Entry
    Private _selectedStaffItem As StaffListItem
    Private _staffList As StaffList
    Private _staffListCache As StaffList

    ''' <summary>
    ''' Forwards unchanged to the availability form's shared helper, so both forms set enabled state
    ''' in one place.
    ''' </summary>
    Friend Shared Sub SetControlEnabled(ByVal control As Object, ByVal enabled As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlEnabled(control, enabled)
    End Sub

    Friend Shared Function StartProcess(ByVal fileName As Object) As Object
        Return Global.WelroDex.Xero.modXero.StartProcess(fileName)
    End Function

    Friend Shared Function GetCmbStatus(ByVal target As Object) As Object
        ' Only works when target is an instance of this form. It returns its cmbStatus control
        ' boxed as Object.
        Return DirectCast(target, frmOnboardingStaffManagement).cmbStatus
    End Function

    Friend Shared Function GetContactEmail(ByVal target As Object) As Object
        Return DirectCast(target, OnBoardingConfig.OnBoardingContactInfo).ContactEmail
    End Function

    Friend Shared Function GetEmailForgot(ByVal target As Object) As Object
        Return DirectCast(target, clAccess).EmailForgot
    End Function

    Friend Shared Function GetFileStoreFileName(ByVal target As Object) As Object
        Return DirectCast(target, SportalFileStore).FileStoreFileName
    End Function

    Friend Shared Function GetFirstName(ByVal target As Object) As Object
        Return DirectCast(target, OnBoardingStaffInfo).FirstName
    End Function

    Friend Shared Function GetSfnDeclarationAttachment(ByVal target As Object) As Object
        Return DirectCast(target, OnBoardingStaffInfo).SFNDeclarationAttachment
    End Function

    Friend Shared Function GetStaffPinCode(ByVal target As Object) As Object
        Return DirectCast(target, OnBoardingStaffInfo).PinCode
    End Function

    ''' <summary>
    ''' Returns Boolean rather than Object, so callers can test the flag without casting again.
    ''' </summary>
    Friend Shared Function IsDoNotSendToCentralisedPayroll(ByVal target As Object) As Boolean
        Return DirectCast(target, OnBoardingStaffInfo).DoNotSendToCentralisedPayroll
    End Function

    Friend Shared Function IsNonPayrollStaff(ByVal target As Object) As Boolean
        Return DirectCast(target, OnBoardingStaffInfo).NonPayrollStaff
    End Function

    Friend Shared Sub SetOnboardingStatus(ByVal target As Object, ByVal value As OnBoardingStaffInfo.eOnboardingStatus)
        DirectCast(target, OnBoardingStaffInfo).OnBoardingStatus = value
    End Sub

    Friend Shared Sub SetWelcomeEmailSentToEmail(ByVal target As Object, ByVal value As Object)
        ' DirectCast to String accepts only a String or Nothing. Any other boxed value throws
        ' instead of being converted.
        DirectCast(target, OnBoardingStaffInfo).WelcomeEmailSentToEmail = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' Takes no target and simply returns the Sportal site code from modSportal.
    ''' </summary>
    Friend Shared Function GetSportalSiteCode() As String
        Return Global.WelroDex.modSportal.SiteCodeForSportal()
    End Function
End Class
End Namespace
