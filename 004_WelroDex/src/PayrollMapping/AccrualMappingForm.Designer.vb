#Region "Options"

Option Strict On
Option Explicit On

#End Region

Imports System.ComponentModel
Imports WelroDex
Imports WelroDex.modEnums

Namespace PayrollMapping
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class AccrualMappingForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents fgrdAccmap As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlpayrollGroup As System.Windows.Forms.Panel
    Friend WithEvents pnlMapp As System.Windows.Forms.Panel
    Friend WithEvents btncleargenericlist As System.Windows.Forms.Button
    Friend WithEvents btnMapFile As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblisnew As System.Windows.Forms.Label
    Friend WithEvents btndelprofile As System.Windows.Forms.Button
    Friend WithEvents btnviewsites As System.Windows.Forms.Button
    Friend WithEvents butCopyMapping As System.Windows.Forms.Button
    Friend WithEvents chkUnsetBatches As System.Windows.Forms.CheckBox

#Region "Declarations"

    Dim mapping As List(Of clGlobalSettings.MyobSettings.clMapping)
    Private _fileMappings As List(Of clsGenericAccrImport.clsFileMapping)
    Private _payrollFormat As enmPayrollFormat
    Dim _globalSettings As clGlobalSettings
    Private _parentForm As Form
    Friend Shared DefaultInstance As AccrualMappingForm
#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
