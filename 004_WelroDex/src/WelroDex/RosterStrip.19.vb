Imports WelroDex.clsMain

Namespace WelroDex
Partial Public Class RosterStrip
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Returns 0 when no item name matches, the same value as a match at index 0; otherwise returns
    ''' the highest matching index.
    ''' </summary>
    ''' <summary>The start of the name of every role item of the menu (as RosterStrip.5 names them).</summary>
    Private ReadOnly Property cnst_Role_Base_Tool_Strip_Name As String
        Get
            Return CStr(GetResourceString(302658))
        End Get
    End Property

    Public Function Last_Role_Menu_Index() As Integer
        Dim Index As Integer = 0
        For I As Integer = 0 To mnuRightClick.Items.Count - 1
            If mnuRightClick.Items(I).Name.StartsWith(cnst_Role_Base_Tool_Strip_Name) Then
                Index = I
            End If
        Next

        Return Index
    End Function

    Private Sub mnuRightClick_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If mnuRightClick.IsDropDown Then
            ' A zero delta counts as a downward scroll.
            If e.Delta > 0 Then
                SendKeys.SendWait("{UP}")
            Else : SendKeys.SendWait("{DOWN}")
            End If
        End If
    End Sub
End Class
End Namespace
