' Adds two helpers for the right-click menu: one finds where the "tsmiRoles" items end, and one
' lets the mouse wheel move the highlight through the open menu by sending arrow keystrokes.
Option Explicit On
Imports SolriNia.Core
Imports System.Data.Common
Imports System.Data.SqlClient
Imports SolriNia.datacalls
Imports System.Xml.Serialization


Namespace WelroDex
Partial Public Class RosterStripAPIv1_0
    Inherits System.Windows.Forms.UserControl

#Region "Private Methods"

#Region "Roster Menu Right Click Events"

    Public Function Last_Role_Menu_Index() As Integer
        ' Stays 0 when no item matches, which looks the same as the first item matching.
        Dim li_Counter_Max As Integer = 0
        For li_Counter As Integer = 0 To mnuRightClick.Items.Count - 1
            If mnuRightClick.Items(li_Counter).Name.StartsWith("tsmiRoles") Then
                li_Counter_Max = li_Counter
            End If
        Next
        Return li_Counter_Max
    End Function

    Private Sub mnuRightClick_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If mnuRightClick.Visible = True Then
            ' A positive delta sends Up, while zero or a negative delta sends Down.
            If e.Delta > 0 Then
                SendKeys.SendWait("{UP}")
            Else
                SendKeys.SendWait("{DOWN}")
            End If
        End If
    End Sub

#End Region
#End Region

End Class
End Namespace
