Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColours
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private ItemHeight As Integer = 40
    Private ItemWidth As Integer = 40
    Private SelectedIndex As Integer = 0
    Private AllowColours As New List(Of frmColours.detColour)
    Private RoleColours As New List(Of frmColours.detColour)
    Private GroupColours As New List(Of frmColours.detColour)
    Private DepartmentColours As New List(Of frmColours.detColour)
    Private StandardColours As New List(Of frmColours.detColour)
    Protected mOTColours As New List(Of clColours.clOTColour)
    Private SavedSettings As ObsaTo.Core.UserSettings
    Private PreviousSettings As ObsaTo.Core.UserSettings
    Private LookupTextOne As String = ""
    Private LookupTextTwo As String = ""
    Private LookupTextThree As String = ""
    Private LookupTextFour As String = ""
    Private CompareTitleA As String = ""
    Private CompareTitleB As String = ""
    Private CompareTitleC As String = ""
    Private CompareTitleD As String = ""
    Private CompareTitleE As String = ""
    Private LookupTextTen As String = ""
    Private ErrorShiftCaption As String = ""
    Private AlternateRowCaption As String = ""
    Private LookupTextThirteen As String = ""
    Private LookupTextFourteen As String = ""
    Private ClockInLineCaption As String = ""
    Private ClockOutLineCaption As String = ""
    Private CompareTitleI As String = ""
    Private CompareTitleJ As String = ""
End Class
End Namespace
