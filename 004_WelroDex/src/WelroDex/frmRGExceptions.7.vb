' Adds to the partial exceptions report form an integer-backed enum naming three clock, roster and
' pay pairings.
Option Explicit On
Imports WelroDex.clTimeEntry
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports C1.C1Excel
Imports WelroDex.clGRidActions

Namespace WelroDex
Partial Public Class frmRGExceptions
    Inherits frmRGBaseReport


    ''' <summary>
    ''' Members have explicit values 0 to 2, so stored or passed integers keep their meaning if
    ''' members are reordered.
    ''' </summary>
    Public Enum eReportType As Integer
        ClockvsPays = 0
        RosterVsPays = 1
        RostervsClock = 2
    End Enum

End Class

End Namespace
