#Region "Imports"

Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports C1.Win.C1List

Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports C1.C1Excel
Imports System.Math
Imports Microsoft.VisualBasic
Imports C1.Win.C1Command

Imports C1.C1Report
Imports C1.C1Preview
Imports C1.Win.C1Chart
Imports C1.Win.C1SuperTooltip
#End Region

Namespace WelroDex
Partial Public Class frmRGSiteListSelection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Same signature as System.EventHandler, so a method written for EventHandler also fits these
    ''' delegates.
    ''' </summary>
    Public Delegate Sub GridLoadedEventHandler(sender As Object, e As EventArgs)
    ''' <summary>
    ''' Typed as EventArgs, so handlers get no selection data through this parameter.
    ''' </summary>
    Public Delegate Sub GridSelectionChangedEventHandler(sender As Object, e As EventArgs)

    ''' <summary>
    ''' The title and help of the report step that holds this selection (the texts the reports
    ''' give their site step).
    ''' </summary>
    Public Shared ReadOnly Property ReportTitle As String
        Get
            Return CStr(StringTable.StringTable.GetMessageText(548636))
        End Get
    End Property

    Public Shared ReadOnly Property ReportInstructions As String
        Get
            Return CStr(StringTable.StringTable.GetMessageText(548664))
        End Get
    End Property

End Class
End Namespace
