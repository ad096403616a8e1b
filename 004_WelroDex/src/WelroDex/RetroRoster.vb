Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class RetroRoster
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Days per roster cycle: 14 when the fortnightly setting is on, otherwise 7. This initializer
    ''' runs when the form is constructed, before InitializeComponent, so that setting must already
    ''' be readable then.
    ''' </summary>
    Private _cycleLength As Integer = CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))
    Private _isInitialized As Boolean = True
    Private ghost As C1.Win.C1FlexGrid.C1FlexGrid
    Private _shiftHelper As RetroRoster.clGShifthelper = New RetroRoster.clGShifthelper
    Private Shared _defaultInstance As RetroRoster

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is always disposed, even if disposing the
        ' components throws.
        Try
            ' Components are released only on an explicit Dispose call, and only if the container
            ' was ever created.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class

End Namespace
