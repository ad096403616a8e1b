' Holds serializable per-location connection and account settings, plus a per-email cache of MFA
' tokens. The default indexed property reads and writes that cache by email. It treats tokens that
' expire within two minutes of local time as gone and prunes them.
Imports System.Security

Namespace WelroDex
<Serializable()>
Public Class clLocation
    Public Server As String
    Public Username As String
    Public InstallCode As String
    Public LocationName As String
    Public APILocId As Long
    Public APIKey As String
    Public APISecret As String
    Public LastDiskSpaceNotification As DateTime
    Public UserType As SecurityUtilsv2_0.UserType = SecurityUtilsv2_0.UserType.END_USER
    Public rawMFATokens As New List(Of MFAToken)
    Default Public Property MFATokens(Email As String) As MFAToken
        Get
            Dim CheckTime As DateTime
            CheckTime = Now
            ' Walks backwards so RemoveAt does not shift items not yet visited, and the last-added
            ' match for the email wins.
            For i = rawMFATokens.Count - 1 To 0 Step -1
                If rawMFATokens(i).Email = Email Then
                    ' For example, a token expiring at 10:01, checked at 10:00, is removed and the
                    ' scan moves on to older matches.
                    If rawMFATokens(i).UTCExpiry.ToLocalTime < CheckTime.AddMinutes(2) Then
                        rawMFATokens.RemoveAt(i)
                        Continue For
                    End If
                    Return rawMFATokens(i)
                End If
            Next
            ' The returned empty token has blank Email and Token and is not added to the list.
            Return New MFAToken
        End Get
        Set(value As MFAToken)
            Dim monitor As Boolean
            Dim Expired As DateTime
            Expired = Now
            monitor = False
            For i = rawMFATokens.Count - 1 To 0 Step -1
                ' Once the newest match is updated, every older entry for that email is deleted as
                ' a duplicate.
                If monitor Then
                    If rawMFATokens(i).Email = Email Then
                        rawMFATokens.RemoveAt(i)
                        Continue For
                    End If
                Else
                    If rawMFATokens(i).Email = Email Then
                        rawMFATokens(i).Token = value.Token
                        rawMFATokens(i).UTCExpiry = value.UTCExpiry
                        monitor = True
                    End If
                End If
                ' Prunes near-expired tokens of any email. If the new expiry is within two
                ' minutes, this also removes the entry just updated, and nothing is appended.
                If rawMFATokens(i).UTCExpiry.ToLocalTime < Expired.AddMinutes(2) Then
                    rawMFATokens.RemoveAt(i)
                    Continue For
                End If
            Next
            ' Appends a copy rather than storing value itself.
            If monitor = False Then
                Dim t As New MFAToken
                t.Email = Email
                t.Token = value.Token
                t.UTCExpiry = value.UTCExpiry
                rawMFATokens.Add(t)
            End If

        End Set
    End Property
End Class

<Serializable()>
Public Class MFAToken
    Public Email As String = ""
    Public Token As String = ""
    Public UTCExpiry As DateTime
End Class
End Namespace
