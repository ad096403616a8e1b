Namespace DepartmentPrinting
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintOptionsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Private _currentPrintData As WelroDex.clPrintData
    Private _exportData As WelroDex.clPrintData
    Private _printJob As WelroDex.clPrint
    Private _defaultPrintData As WelroDex.clPrintData
    Private _altPrintData As WelroDex.clPrintData
    Private _detailPrintData As WelroDex.clPrintData
    Private _reportTitle As String
    Private _exportFileName As String
    Private _copyCount As Integer
    Private _isLandscape As Boolean
    Private _defaultLandscape As Boolean
    Private _keepPageBreaks As Boolean
    Private _defaultUseMargins As Boolean
    Private _printAllSettings As Boolean
    Private _customisedAward As ObsaTo.Core.CustomisedAward
    Private _previewAction As PreviewPrintAction
    Private _layoutChoice As PageSetupAction
    Private _printAction As PrintRequestedHandler
End Class
End Namespace
