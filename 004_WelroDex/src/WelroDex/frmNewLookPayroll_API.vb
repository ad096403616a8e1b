' Defines a designer-generated partial form class that extends frmPayroll_API with a select-all
' check box, an unprocess button and a refresh picture box, and releases its component container
' on disposal. Most of the class is shared Friend helpers that each do one thing: forward a call
' to a function in another module, or cast an Object argument to a concrete type and read or set
' one member. None of the helpers keeps state, so they can be called in any order.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmNewLookPayroll_API
    Inherits frmPayroll_API

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers declared with a Handles clause attach to these controls.
    ''' </summary>
    Friend WithEvents nckSelectAll As NewCheckBox
    Friend WithEvents nbtUnprocess As NewButton
    Friend WithEvents pbRefresh As PictureBox

    ''' <summary>
    ''' The debugger steps over this method instead of stopping inside it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base class dispose even if disposing the component container
        ' throws.
        Try
            ' When disposing is False, only the base call runs and the container is left
            ' untouched.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the message text that StringTable.GetMessageText gives for the id.
    ''' </summary>
    Friend Shared Function GetDataItem(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function GetComboText(ByVal target As Object) As Object
        Return Global.WelroDex.frmSMSSend.GetComboText(target)
    End Function

    Friend Shared Function GetWhiteColor() As Color
        Return Global.RosterPrinting2.RosterPrintHelper.GetWhiteColor()
    End Function

    Friend Shared Sub SetCheckBoxChecked(ByVal target As Object, ByVal value As Boolean)
        Global.App.RosterSelection.DayGroupForm.SetCheckBoxChecked(target, value)
    End Sub

    ''' <summary>
    ''' DirectCast throws InvalidCastException unless target is this form type or a subclass; a
    ''' Nothing target passes the cast and then fails with NullReferenceException when the member is
    ''' read.
    ''' </summary>
    Friend Shared Function GetNotSubmittedListView(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookPayroll_API).nlvNotSubmitted
    End Function

    Friend Shared Sub SetControlVisible18(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    ''' <summary>
    ''' Sets the font padding, in points, on a control that must be a NewListView.
    ''' </summary>
    Friend Shared Sub SetNewListViewFontPaddingPoints(ByVal target As Object, ByVal value As Single)
        DirectCast(target, NewListView).FontPaddingPoints = value
    End Sub

    ''' <summary>
    ''' Black comes straight from the Color struct, while the rebrand colours below are read from
    ''' modNewLookColours.
    ''' </summary>
    Friend Shared Function GetBlackColour() As Color
        Return Color.Black
    End Function

    Friend Shared Function GetRebrandBackColour() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_BG
    End Function

    Friend Shared Function GetRebrandForeColour() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_FG
    End Function

    Friend Shared Function GetRebrandMagentaColour() As Color
        Return Global.WelroDex.NewLook.Colours.modNewLookColours.REBRAND_MAGENTA
    End Function

    Friend Shared Function ConvertStaffListForPrinting(ByVal staffList As Object) As Object
        Return Global.WelroDex.StaffUtilsv2_0.modAPIStaffv2_0.ConvertToclStaffForPrinting(DirectCast(staffList, ObsaTo.Core.StaffList))
    End Function

    ''' <summary>
    ''' Reports whether _comodMain says the rebrand dark mode is in use.
    ''' </summary>
    Friend Shared Function IsRebrandDarkModeEnabled() As Boolean
        Return Global.WelroDex._comodMain.UseRebrandDarkMode()
    End Function

    Friend Shared Function ConvertGlobalToParallelSettings(ByVal settings As Object) As clGlobalSettings
        Return ParallelUtilsv2_0.modAPIParallelsv2_0.ConvertGlobalSettingsToParallelSettings(DirectCast(settings, clGlobalSettings))
    End Function

    ''' <summary>
    ''' Casts mappings to clGlobalSettings.MyobSettings and returns the company-file index it finds
    ''' for siteName.
    ''' </summary>
    Friend Shared Function FindCompanyFileIndex(ByVal mappings As Object, ByVal siteName As String) As Integer
        Return DirectCast(mappings, clGlobalSettings.MyobSettings).IndexOfCompanyFile(siteName)
    End Function

    ''' <summary>
    ''' Casts form to Form and has PayrollDatabaseFactory create the payroll output object for the
    ''' chosen format.
    ''' </summary>
    Friend Shared Function OpenPayrollOutput(ByVal form As Object, ByVal payrollFormat As modEnums.enmPayrollFormat) As PayrollExporter.IAppInfo
        Return DialogLauncher.PayrollDatabaseFactory.CreateDatabase(DirectCast(form, Form), payrollFormat)
    End Function

    Friend Shared Function GetDbAppTitle(ByVal payrollDb As Object) As String
        Return DirectCast(payrollDb, PayrollExporter.IAppInfo).App_Title
    End Function

    Friend Shared Function GetDbOutputType(ByVal payrollDb As Object) As String
        Return DirectCast(payrollDb, PayrollExporter.IAppInfo).OutputType()
    End Function

    Friend Shared Function GetMaxColumnsPerSection(ByVal printData As Object) As Integer
        Return DirectCast(printData, clPrintData).MaxColumnsInASection()
    End Function

    ''' <summary>
    ''' twoPagesWide is passed through, so the column count for a section can differ with the page
    ''' layout.
    ''' </summary>
    Friend Shared Function GetSectionColumns(ByVal section As Object, ByVal twoPagesWide As Boolean) As Integer
        Return DirectCast(section, clPrintData.SectionDetail).ColumnCount(twoPagesWide)
    End Function

    Friend Shared Function GetOptionCheckBox(ByVal printForm As Object) As Object
        Return DirectCast(printForm, DepartmentPrinting.PrintOptionsForm).chkOpt
    End Function

    Friend Shared Function GetPrintButton(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookPayroll_API).ncoPrint
    End Function

    ''' <summary>
    ''' Returns the refresh image resource.
    ''' </summary>
    Friend Shared Function GetRefreshValue() As Image
        Return AppResources.ImageResources.refresh
    End Function

    Friend Shared Sub ReadPayGroups(ByVal batchCode As String)
        _comodSerialise.CentralisedReadPayGroups(batchCode)
    End Sub

    ''' <summary>
    ''' Removes characters that are invalid in file names, using _comodMain.
    ''' </summary>
    Friend Shared Function SanitiseFileName(ByVal fileName As String) As String
        Return _comodMain.RemoveInvalidFileNameChars(fileName)
    End Function

    ''' <summary>
    ''' Casts form to Form and prints the site summaries that start at startDate.
    ''' </summary>
    Friend Shared Sub ShowFormForDate(ByVal form As Object, ByVal startDate As Date)
        TimesheetHelpers.TimesheetPrinter.PrintSiteSummaries(DirectCast(form, Form), startDate)
    End Sub
End Class
End Namespace
