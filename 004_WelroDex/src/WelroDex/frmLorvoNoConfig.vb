Imports WelroDex.wlDataTypes
Imports WelroDex.BridaToProcesses
Imports WelroDex.LorvoNo
Imports WelroDex.wlClasses
Imports WelroDex.LorvoNo.BridaToClasses

Namespace WelroDex
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Public Class frmLorvoNoConfig
        Inherits System.Windows.Forms.Form

        Private _components As System.ComponentModel.IContainer

        Friend WithEvents btnLoadRosterTypes As WelroDex.NewButton
        Friend WithEvents fpRosterTypes As System.Windows.Forms.FlowLayoutPanel
        Friend WithEvents btnLoadSiteGrid As WelroDex.NewButton
        Friend WithEvents chkIncTerminatedStaff As WelroDex.NewCheckBox
        Friend WithEvents nckInsertBreaks As WelroDex.NewGroupCheck
        Friend WithEvents nudBreakLonger As WelroDex.NewNumericUpDown
        Friend WithEvents nudBreakMins As WelroDex.NewNumericUpDown
        Friend WithEvents NewLabel8 As WelroDex.NewLabel
        Friend WithEvents btnClearLinks As WelroDex.NewButton
        ' This layout holds the shift handling and break settings on the credentials tab and has no
        ' site choice tab, so these pages stand on no tab control and removing them changes nothing.
        Friend WithEvents tpShiftHandling As New System.Windows.Forms.TabPage
        Friend WithEvents tpBreaks As New System.Windows.Forms.TabPage
        Friend WithEvents tpSiteChoice As New System.Windows.Forms.TabPage

        ''' <summary>
        ''' mSilkConfig and SScodeMap are Public, so code outside the form can read and replace them
        ''' directly.
        ''' </summary>
        Public mSilkConfig As BridaToClasses.clLorvoNoConfig

        Dim _utils As Utils

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' MyBase.Dispose sits in Finally so the form's window handle and child controls are
            ' still released even if disposing the component container throws.
            Try
                ' When disposing is False the call comes from the finalizer, and other managed
                ' objects may already be finalized, so they are only touched on an explicit
                ' Dispose.
                If disposing Then
                    ' _components stays Nothing unless a non-visual component was added to the
                    ' container, so it is checked before Dispose is called on it.
                    If Not (_components Is Nothing) Then
                        _components.Dispose()
                    End If
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

    End Class
End Namespace
