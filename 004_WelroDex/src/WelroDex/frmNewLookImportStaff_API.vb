Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewLookImportStaff_API
    Inherits WelroDex.frmImportStaff_API

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is only created when the designer adds components that need it, so it
            ' can be Nothing. It is disposed only on an explicit Dispose call, never on the
            ' finalizer path, where disposing is False.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' The base Dispose runs in Finally so the form still releases its window handle and
            ' child controls even if disposing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

#Region "** load form "
    Private _isInitializing As Boolean
    'MUST BE FULLY QUALIFIED SO VB DOES NOT LOCK THIS IN AS CURRENT INSTANCE 
    Friend Shared _defaultInstance As WelroDex.frmNewLookImportStaff_API
#End Region

End Class
End Namespace
