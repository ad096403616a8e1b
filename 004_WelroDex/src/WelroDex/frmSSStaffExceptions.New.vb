Imports WelroDex.LorvoNo.BridaToClasses

Namespace WelroDex
Partial Public Class frmSSStaffExceptions

    ''' <summary>
    ''' The form in exception mode: lists StaffExceptions for linking against silkConfig's mappings.
    ''' </summary>
    Public Sub New(ByVal silkConfig As clLorvoNoConfig, ByVal StaffExceptions As clSimpleSalonStaffMappings.clExceptionInfo)
        InitializeComponent()
        Me.StaffExceptions = StaffExceptions
        Me.SilkConfig = silkConfig
    End Sub

End Class
End Namespace
