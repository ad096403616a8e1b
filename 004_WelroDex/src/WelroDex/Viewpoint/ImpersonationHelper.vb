Imports System.Runtime.InteropServices
Imports System.Security.Principal

Namespace WelroDex.Viewpoint
    ''' <summary>
    ''' Runs an action under another Windows account, so a file lands on a share with that
    ''' account's rights. Where there is no Windows logon to take (not on Windows), the action
    ''' runs as the current user.
    ''' </summary>
    Friend NotInheritable Class ImpersonationHelper

        Private Const LOGON32_LOGON_NEW_CREDENTIALS As Integer = 9
        Private Const LOGON32_PROVIDER_WINNT50 As Integer = 3

        <DllImport("advapi32.dll", SetLastError:=True, CharSet:=CharSet.Unicode)>
        Private Shared Function LogonUser(ByVal userName As String, ByVal domain As String, ByVal password As String, ByVal logonType As Integer, ByVal logonProvider As Integer, ByRef token As IntPtr) As Boolean
        End Function

        <DllImport("kernel32.dll", SetLastError:=True)>
        Private Shared Function CloseHandle(ByVal handle As IntPtr) As Boolean
        End Function

        Public Shared Sub Impersonate(ByVal UserName As String, ByVal Domain As String, ByVal Password As String, ByVal Work As Action)
            If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
                Work()
                Return
            End If

            Dim token As IntPtr = IntPtr.Zero
            If Not LogonUser(UserName, Domain, Password, LOGON32_LOGON_NEW_CREDENTIALS, LOGON32_PROVIDER_WINNT50, token) Then
                Throw New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error())
            End If
            Try
                Using identity As New WindowsIdentity(token)
                    Using context As WindowsImpersonationContext = identity.Impersonate()
                        Work()
                    End Using
                End Using
            Finally
                CloseHandle(token)
            End Try
        End Sub

    End Class
End Namespace
