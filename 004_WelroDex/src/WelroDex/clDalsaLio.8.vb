Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient

Imports ObsaTo.Core
Imports WelroDex.WLEnums
Imports System.Math



Namespace WelroDex
Partial Public Class clDalsaLio

    ''' <summary>
    ''' Nested and Private, so only code in clDalsaLio, across all its partial files, can
    ''' create or read it.
    ''' </summary>
    Private Class CsvColumn
        ''' <summary>
        ''' Both fields start as Nothing until assigned; no check enforces a value.
        ''' </summary>
        Public FirstText As String
        Public SecondText As String
    End Class

    ''' <summary>
    ''' Gets the staff of the site specified
    ''' </summary>
    ''' <param name="SiteName">The site name</param>
    ''' <param name="outStaff">The old rostering staff structure</param>
    ''' <param name="outStaffAPI">The new rostering staff structure</param>
    ''' <remarks></remarks>
    Public Delegate Sub GetStaffFileEventHandler(SiteName As String, ByRef outStaff As clStaff, ByRef outStaffAPI As ObsaTo.Core.StaffList, KeepNonPayrollStaff As Boolean)

    
End Class

End Namespace
