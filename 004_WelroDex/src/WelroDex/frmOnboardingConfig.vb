Imports WelroDex.BridaToAPI_BETA
Imports WelroDex.ObsaTo
Imports WelroDex.Staff_OnBoarding.clSuperFundInfo
Imports WelroDex.Staff_OnBoarding

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmOnboardingConfig
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Dim _formatUtils As Utils
    Dim _currentValue As String

    'Super Funds List
    Dim _superFundList As List(Of clSuperFundInfo)

    Dim _promptSections As UserPromptSections

    Dim _ListOfEmailAddresses As List(Of String)
    ''' <summary>
    ''' Where the standard email attachments were written on this computer when the settings were
    ''' loaded; saving uploads them again from here.
    ''' </summary>
    Dim ListOfOnboardingAttachmentsPaths As List(Of String)
    ''' <summary>
    ''' The program's resource strings, where the page's messages are looked up by key.
    ''' </summary>
    Private ReadOnly RM As Global.System.Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' A Boolean field starts as False, so a caller reading this after the form closes sees False
    ''' unless code here has set it.
    ''' </summary>
    Public SaveIsValid As Boolean

    ''' <summary>
    ''' Like the other fields declared with Dim, this is Nothing until assigned, and so are
    ''' _superFundList, _promptSections and _ListOfEmailAddresses. Code that runs before they are
    ''' set must not dereference them.
    ''' </summary>
    Dim _refreshTimer As Timer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' This method disposes only what is held in _components and then the base form. Fields
        ' declared below that are not added to that container, such as _refreshTimer, are not
        ' released here.
        Try
            ' Managed components are released only on an explicit Dispose call. When called from
            ' the finalizer, disposing is False and the other managed objects may already have
            ' been finalized, so they must not be touched.
            If disposing Then
                ' The container stays Nothing when the designer created no components that need
                ' it, so it must be checked before use.
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            ' This sits in Finally so the base form always releases its handle and child controls,
            ' even if disposing the component container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend Shared Function GetObjectByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function GetCustomInputMaxLengthTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmOnboardingConfig).txtcustomInputMaxLength
    End Function

    Friend Shared Function GetCustomPromptSeqTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmOnboardingConfig).txtCustomPromptSeq
    End Function

    Friend Shared Function GetCustomPromptTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmOnboardingConfig).txtCustomPrompt
    End Function

    Friend Shared Function GetSectionEnabledCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmOnboardingConfig).chkSectionEnabled
    End Function

    Friend Shared Function GetUserPromptOptionListTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmOnboardingConfig).txtUserPromptOptionList
    End Function

    Friend Shared Sub SetOnBoardingSiteCode(ByVal target As Object, ByVal value As Object)
        DirectCast(target, OnBoardingConfig).SiteCode = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetPromptOptionList(ByVal target As Object, ByVal value As Object)
        DirectCast(target, UserPrompt).OptionList = DirectCast(value, String)
    End Sub

    Friend Shared Sub SetPromptType(ByVal target As Object, ByVal value As UserPrompt.eOnboardingInputTypes)
        DirectCast(target, UserPrompt).PromptType = value
    End Sub

    ''' <summary>The portal site this configuration belongs to.</summary>
    Private Shared Function GetSiteCode() As String
        Return modSportal.SiteCodeForSportal()
    End Function

    Private Shared Function ThisSiteNameContextToSite() As String
        Return modSportal.SiteCodeForSportal()
    End Function

    ''' <summary>The attachments are stored in a folder of their own for each portal site.</summary>
    Private ReadOnly Property VirtualGroupPath As String
        Get
            Return ThisSiteNameContextToSite()
        End Get
    End Property

    ''' <summary>
    ''' A contact's mobile or phone number: digits, with spaces, brackets, dashes and a leading
    ''' plus allowed between them, and at least one digit.
    ''' </summary>
    Private Shared Function IsValidInput(ByVal number As String) As Boolean
        Dim digits As Integer = 0
        For Each c As Char In number.Trim()
            If Char.IsDigit(c) Then
                digits += 1
            ElseIf " ()-+".IndexOf(c) < 0 Then
                Return False
            End If
        Next
        Return digits > 0 AndAlso number.Trim().LastIndexOf("+"c) <= 0
    End Function
End Class
End Namespace
