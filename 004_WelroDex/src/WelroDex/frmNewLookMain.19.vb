' Wires the leaf items of the run-time menus to one click handler. That handler sends a click to
' ProcessMenuItem when the setup is a centralised payroll bureau and this location is the bureau,
' and otherwise to the MenuItem overload of HandleMenuItemClick.
Imports Microsoft.Win32
Imports Renci.SshNet.Sftp
Imports WelroDex.EarningsRuleHelper

Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

    Private Sub HandleMenuItemClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Both flags must be true. A centralised setup viewed from any other location falls
        ' through to the overload.
        If _comodFiles.GarviDex.CentralisedPayrollBureau Then
            If _comodFiles.GarviDex.ThisLocationIsPayrollBureau Then
                Call ProcessMenuItem(CType(sender, MenuItem))
                Exit Sub
            End If
        End If

        Call HandleMenuItemClick(CType(sender, MenuItem))
    End Sub

    ''' <summary>
    ''' The menus are built at run time: each item without items of its own is joined here.
    ''' </summary>
    Private Sub JoinMenuItems(ByVal items As Menu.MenuItemCollection)
        For Each item As MenuItem In items
            If item.MenuItems.Count = 0 Then
                AddHandler item.Click, AddressOf HandleMenuItemClick
            Else
                ' Parent items get no handler; recursing here reaches leaves at any depth.
                JoinMenuItems(item.MenuItems)
            End If
        Next
    End Sub

End Class
End Namespace
