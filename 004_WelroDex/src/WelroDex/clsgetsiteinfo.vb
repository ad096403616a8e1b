' Holds a site code, server name and password as plain public fields, with no methods or
' validation.
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid


Namespace WelroDex
Public Class clsgetsiteinfo
    Public Sitecode As String
    Public Servername As String
    Public Password As String
End Class
End Namespace
