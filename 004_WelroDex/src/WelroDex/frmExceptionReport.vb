' Holds the form's report controls and a set of shared helpers. Each helper hands its arguments
' straight to a routine in another module (string table, site files, availability, roster
' printing, time), adding at most a DirectCast, so callers can reach those routines through this
' form without naming their modules. The helpers touch no instance state and can run before any
' form exists.
Namespace WelroDex
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExceptionReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid is built by the field initializer, so it already exists when the constructor calls
    ''' InitializeComponent.
    ''' </summary>
    Private ResultGrid As C1.Win.C1FlexGrid.C1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
    Private IsInitialized As Boolean = True
    ''' <summary>
    ''' Shared, so every instance of the form sees one reference.
    ''' </summary>
    Friend Shared DefaultInstance As frmExceptionReport

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes base disposal run even if disposing the component container throws.
        Try
            ' When disposing is False the call comes from finalization, so managed components are
            ' left alone.
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private Components As System.ComponentModel.IContainer

    Friend WithEvents ExportStaffCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents StaffListComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SaveToExcelButton As System.Windows.Forms.Button

    ''' <summary>
    ''' Returns Object, so callers must convert the message text themselves.
    ''' </summary>
    Friend Shared Function GetLocalizedText(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function ResolveHandleFromToken(ByVal token As Integer) As RuntimeTypeHandle
        Return Global.Generated.ModuleTokenResolver.GetTypeHandleByToken(token)
    End Function

    Friend Shared Function ContainsText(ByVal text As Object, ByVal search As Object) As Boolean
        Return Global.WelroDex.clsSiteFiles.ContainsText(text, search)
    End Function

    Friend Shared Function ConvertStaffForPrinting(ByVal staffList As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.ConvertStaffForPrinting(staffList)
    End Function

    Friend Shared Function FindGroupIndex(ByVal a As Object, ByVal b As Object) As Integer
        Return Global.RosterPrinting2.RosterPrintHelper.FindGroupIndex(a, b)
    End Function

    Friend Shared Function GetTotalMinutes(ByVal target As Object) As Integer
        ' Throws InvalidCastException if target is not a clDay, and NullReferenceException if it
        ' is Nothing.
        Return DirectCast(target, clSubmitted.clDay).TotalMinutes
    End Function

    Friend Shared Function FormatTime(ByVal time As Object) As Object
        Return DirectCast(time, Global.WelroDex.clTime).ToString()
    End Function

    Friend Shared Function ConvertRosterForPrinting(ByVal startDate As Date, ByVal roster As Object) As Object
        ' The roster is cast before conversion, so a roster of the wrong type fails here with
        ' InvalidCastException.
        Return Global.WelroDex.RosterUtilsv2_0.modAPIRosterv2_0.ConvertToclRosterForPrinting(startDate, DirectCast(roster, ObsaTo.Core.Roster))
    End Function
End Class
End Namespace
