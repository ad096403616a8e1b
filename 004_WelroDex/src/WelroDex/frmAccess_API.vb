' Form-level state for choosing users, plus shared helpers that reach members through an untyped
' reference. The fields hold the user and site name lists, the selected user, dirty and
' email-change flags, and a set of fixed integers. Each helper casts its Object argument with
' DirectCast and then reads or sets one member. Dispose releases the designer container before the
' base form.
Imports WelroDex.modGlobalData
Imports WelroDex.SecurityUtilsv2_0.modAPISecurityv2_0

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmAccess_API
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
    Private _components As System.ComponentModel.IContainer
#End Region

    Private UserNames As List(Of String) = New List(Of String)
    Private SiteNames As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Starts at -1, below any zero-based list position, so no user is selected at first.
    ''' </summary>
    Private _selectedUserIndex As Integer = -1
    Private IsDirty As Boolean = False
    Private SelectedEmail As String = ""
    Private EmailInput As String = ""
    Private EmailChanged As Boolean = False

    ''' <summary>
    ''' Starts as Nothing until it is assigned, so code that reads it must allow for that.
    ''' </summary>
    Private UserList As WelroDex.SecurityUtilsv2_0.modAPISecurityv2_0.UserList = Nothing

#Region " Error Messages "
    Private StartPage As Integer = 1
    Private ErrorCode As Integer = 2
    Private FinancialsRow As Integer = 3
    Private AdminFinancialsRow As Integer = 4
    Private RowLimit As Integer = 7
    Private ColumnCount As Integer = 8
    Private ModifyEndOfDayRow As Integer = 9
    Private Offset As Integer = 10
    Private PanelWidth As Integer = 21
    Private Priority As Integer = 22
    Private Mode As Integer = 23
    Private SiteDepartments As WelroDex.SecurityUtilsv2_0.modAPISecurityv2_0.SitesDepartmentList
    Private IsBusy As Boolean = False
#End Region

#Region "Sub New()"

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

    <DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the container throws.
        Try

            ' The container is released only on an explicit Dispose, where disposing is True.
            If disposing Then
                If Not _components Is Nothing Then
                    _components.Dispose()
                End If
            End If

        Finally

            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' DirectCast throws InvalidCastException for any other type; a Nothing target passes the cast
    ''' and fails on the member access.
    ''' </summary>
    Friend Shared Function GetChangeEmailButton(ByVal target As Object) As Object
        Return DirectCast(target, frmAccess_API).btnChangeEmail
    End Function

    Friend Shared Function GetDeleteUserButton(ByVal target As Object) As Object
        Return DirectCast(target, frmAccess_API).btnDeleteUser
    End Function

    ''' <summary>
    ''' Unlike the form helpers, this casts to clAccess.
    ''' </summary>
    Friend Shared Function GetUserName(ByVal target As Object) As Object
        Return DirectCast(target, clAccess).UserName
    End Function

    Friend Shared Function GetUsersComboBox(ByVal target As Object) As Object
        Return DirectCast(target, frmAccess_API).cboUsers
    End Function

    Friend Shared Sub SetColWidthIsPercentage(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, uctGrid).usrColWidthIsPercentage = value
    End Sub

    ''' <summary>
    ''' The argument must be a uctGrid.rowAddInfo, and that object is cleared in place.
    ''' </summary>
    Friend Shared Sub ClearRowAddInfo(ByVal rows As Object)
        DirectCast(rows, Global.WelroDex.uctGrid.rowAddInfo).Clear()
    End Sub
End Class
End Namespace
