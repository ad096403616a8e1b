Imports C1.C1Report
Imports C1.Win.C1FlexGrid
Imports WelroDex.SolriNia
Imports WelroDex.BridaToAPI2_0.Objects
Imports System.Net.Security
Imports System.Windows.Forms
Imports System.Security.Cryptography.X509Certificates

Namespace WelroDex.TimesheetUtilsv2_0
Partial Public Module modAPITimesheetFillv2_0

#Region " API Company Bindings"

#Region " API Calls "

#End Region

#End Region
End Module
End Namespace
