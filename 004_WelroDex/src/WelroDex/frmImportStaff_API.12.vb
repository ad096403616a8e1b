' Part of the staff import form: it picks a mobile number from a contact's three phone fields and
' rewrites it with a 614 prefix, and it passes an enabled flag to each control on the form and to
' each control's direct children through SetControlEnabled. The two methods share no state and
' need no call order.
Imports WelroDex.MYOB_Advanced._comodMYOB_Advanced_API

Namespace WelroDex
Partial Public Class frmImportStaff_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks Phone1, then Phone2, then Phone3, keeping the first value whose space-stripped form
    ''' starts with "04" or "614". It returns "" when none qualifies; for example, Phone1 "03 9555
    ''' 1234" is skipped.
    ''' </summary>
    Private Function BuildContactPhone(ByVal myobContact As MainContact) As String

        Dim telephone1 As String = Nothing
        Dim telephone2 As String = Nothing
        Dim telephone3 As String = Nothing
        Dim telephone As String = ""


        If myobContact.Phone1 IsNot Nothing Then
            If String.IsNullOrEmpty(myobContact.Phone1.Value) = False Then
                telephone1 = myobContact.Phone1.Value.Replace(" ", "")
                ' A value stored as "+614..." fails both tests, because the plus sign is removed
                ' only after a number has been chosen.
                If telephone1.StartsWith("04") OrElse telephone1.StartsWith("614") Then
                    telephone = telephone1
                End If
            End If
        End If

        If telephone = "" Then
            If myobContact.Phone2 IsNot Nothing Then
                If String.IsNullOrEmpty(myobContact.Phone2.Value) = False Then
                    telephone2 = myobContact.Phone2.Value.Replace(" ", "")
                    If telephone2.StartsWith("04") OrElse telephone2.StartsWith("614") Then
                        telephone = telephone2
                    End If
                End If
            End If
        End If

        If telephone = "" Then
            If myobContact.Phone3 IsNot Nothing Then
                If String.IsNullOrEmpty(myobContact.Phone3.Value) = False Then
                    telephone3 = myobContact.Phone3.Value.Replace(" ", "")
                    If telephone3.StartsWith("04") OrElse telephone3.StartsWith("614") Then
                        telephone = telephone3
                    End If
                End If
            End If
        End If

        If Not String.IsNullOrEmpty(telephone) Then
            telephone = telephone.Trim()
            telephone = telephone.Replace("+", "").Trim()
            ' Example: "0412 345 678" becomes "0412345678", then "61412345678".
            If telephone.StartsWith("04") Then
                telephone = "614" & telephone.Substring(2)
            End If
        End If

        Return telephone

    End Function

    ''' <summary>
    ''' Only two levels are visited, so controls nested below a container's direct children are
    ''' never passed to SetControlEnabled.
    ''' </summary>
    Private Sub SetAllControlsEnabled(ByVal IS_EXT As Boolean)
        Dim i, k, cnt1, cnt2 As Integer

        cnt1 = Me.Controls.Count - 1
        For i = 0 To cnt1
            ' Each container's children are handled before the container itself.
            If Me.Controls(i).Controls.Count > 0 Then
                cnt2 = Me.Controls(i).Controls.Count - 1
                For k = 0 To cnt2
                    SetControlEnabled(Me.Controls(i).Controls(k), IS_EXT)
                Next
            End If

            SetControlEnabled(Me.Controls(i), IS_EXT)
        Next
    End Sub

End Class
End Namespace
