' Defines part of the email roster form: it disposes the form's component container, holds the
' public fields a caller fills in, and keeps private state and shared helpers. Most of the shared
' functions forward their argument unchanged to a routine in another module. The control getters
' take the form as Object and cast it back to frmEmailRoster, so callers holding only an Object
' reference can still reach its controls.
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid

Imports System.Web.Mail
Imports C1.C1Pdf

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmEmailRoster
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base disposal run even if disposing the component container
        ' throws.
        Try
            If disposing Then
                ' _components is Nothing when no components were ever added, so the check avoids a
                ' null reference.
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

#Region "Properties to hold Instructions to Caller and capture Caller input"
#Region "Passed In Properties               i.e.(Instructions from Caller)"
    ''' <summary>
    ''' These public fields are instructions from the caller and should be assigned before the form
    ''' is used.
    ''' </summary>
    Public GrdmissingEmailPPl As C1FlexGrid
    Public NewLookMtStartDate As DateTime
    Public NewLookRosterObjectPassedIn As clRoster
    Public RosterType As modEnums.enumRosterType
    Public TemplateName As String
    Public PublishedDepartments As List(Of String)
    Public PublishedStaff As List(Of String)
    Public CloseMe As Boolean
    Protected mmHours As clHoursRoster
#End Region

#Region "Returned Properties                i.e.(Info to Caller)"
    'The following will store the changes so that they can be retrieved by the caller in order to update the true unencrypted roster staff names
    Protected ListOfChangedStaffCodes As SortedList(Of String, String)
    Protected ShowDiffList As Boolean
#End Region

#End Region

#Region "Variables to track changes"
    Private _emailWeekly As Boolean
    Private _attachmentPaths As List(Of String)
    Private _currentRoster As clRoster
    Private _isLoadingRoster As Boolean
#End Region

#Region "Do Initialisation of form"
    Protected mbInitialised As Boolean
    ' Holds a list of the departments the user has access to
    Protected AllowedDepartments As List(Of String)

#End Region

#Region "Create an instance of the form, itself"
    ''' <summary>
    ''' A single shared reference for the whole type; it stays Nothing until some code assigns it.
    ''' </summary>
    Friend Shared _defaultInstance As frmEmailRoster
#End Region

    ''' <summary>
    ''' Looks up message text by numeric id in the shared string table.
    ''' </summary>
    Friend Shared Function GetResourceObject(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function GetSplitBreakDifferential(ByVal a As Object) As Integer
        Return Global.WelroDex.RosterStripAPIv1_0.GetSplitBreakDifferential(a)
    End Function

    ''' <summary>
    ''' DirectCast throws InvalidCastException if target is not a frmEmailRoster; the control comes
    ''' back as Object, as it does from the three getters below.
    ''' </summary>
    Friend Shared Function GetBccCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmEmailRoster).chkBCC
    End Function

    Friend Shared Function GetCcTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmEmailRoster).txtCC
    End Function

    Friend Shared Function GetMainGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmEmailRoster).grdMain
    End Function

    Friend Shared Function GetMessageCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmEmailRoster).chkMessage
    End Function

    ''' <summary>
    ''' Passes all three arguments to the printing helper and returns its index unchanged.
    ''' </summary>
    Friend Shared Function FindStaffIndex(ByVal staffEntries As Object, ByVal code As Object, ByVal IncludeTerminated As Boolean) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.FindStaffIndex(staffEntries, code, IncludeTerminated)
    End Function

    ''' <summary>
    ''' Returns the current user's temporary folder path, which ends with a directory separator.
    ''' </summary>
    Friend Shared Function GetTempFolderPath() As String
        Return IO.Path.GetTempPath()
    End Function

    Friend Shared Sub SaveLocalOptions(ByVal form As Object)
        Global.WelroDex.frmNewLookMain.SaveLocalOptions(form)
    End Sub
End Class
End Namespace
