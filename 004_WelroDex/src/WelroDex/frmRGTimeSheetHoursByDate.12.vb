' Holds named constants for a report form derived from frmRGBaseReport: column header texts, cell
' style names and row-type codes, so other parts of the partial class can refer to them by name
' instead of repeating the literals.
Imports C1.C1Report
Imports System.ServiceModel
Imports BridaTo_WinForms_Library
Imports BridaTo_Data_Connector
Imports BridaTo_Win_Forms_GridUtils
Imports Renci.SshNet
Imports WelroDex.BridaToService

Imports SolriNia
Imports ObsaTo


Namespace WelroDex
Partial Public Class frmRGTimeSheetHoursByDate
    Inherits frmRGBaseReport

    ''' <summary>
    ''' Column header texts as constants; anything that matches a column by its header needs these
    ''' exact strings, so editing one changes which column is matched.
    ''' </summary>
    Public Structure colStrings
        Public Const Sitename As String = "Site Name"
        Public Const Staffname As String = "NAME OF EMPLOYEE"
        Public Const DeptName As String = "MAX HOURS"
        Public Const PayGroupName As String = "Paygroup"
        Public Const HoursWorked As String = "Hrs Wkd"
        Public Const SickLeave As String = "SL"
        Public Const AnnualLeave As String = "AL"
        Public Const PHNoWork As String = "PHNoWork"

        Public Const TotEmpHours As String = "TOTAL EMPLOYEE HOURS"

        'Pay Post columns
        Public Const PSlip_OrdHours As String = "PaySlip|Ord"
        ''' <summary>
        ''' Pay slip values share the "PaySlip|" prefix and TOIL values share "Toil|" before the
        ''' bar.
        ''' </summary>
        Public Const Pslip_OTHours As String = "PaySlip|Otime"
        Public Const Pslip_SL As String = "PaySlip|SL"
        Public Const Pslip_AL As String = "PaySlip|AL"
        Public Const Pslip_PH As String = "PaySlip|PH"
        Public Const Pslip_TOIL_Accrued As String = "Toil|Banked Hrs"
        Public Const Pslip_TOIL_Paid As String = "Toil|TIL Paid Hrs"
        Public Const Pslip_PHNoWork As String = "PaySlip|PhNoWork"

        'Reserved columns
        Public Const StaffCode As String = "StaffCode"
        Public Const SiteCode As String = "SiteCode"


        Public Const Filler As String = "   "

    End Structure

    ''' <summary>
    ''' Cell style names; each value equals its constant's name, except StaFFDetail, whose value is
    ''' spelled "StaffDetail".
    ''' </summary>
    Public Structure styleStrings
        Public Const HeadingColor As String = "HeadingColor"
        Public Const TotalLine As String = "TotalLine"
        Public Const BlankLine As String = "BlankLine"
        Public Const DiffLine As String = "DiffLine"
        Public Const OfficeUse As String = "OfficeUse"
        Public Const WhiteCell As String = "WhiteCell"
        Public Const StaFFDetail As String = "StaffDetail"
        Public Const AboveTotal As String = "AboveTotal"
    End Structure

    ''' <summary>
    ''' Site-level codes are 0, 1 and 10, while department-level codes are multiples of 1000, from
    ''' 1000 to 5000.
    ''' </summary>
    Public Enum xlRowType
        StaffDetail = 0
        SiteTotal = 1
        SiteTotalBlank = 10

        DeptHeader = 1000
        DeptSS = 2000
        DeptWL = 3000
        DeptDiff = 4000
        DeptBlank = 5000
    End Enum


End Class
End Namespace
