' Static helpers for the clock settings form. Each takes untyped arguments, casts them to the
' form, window or registry types and forwards one call, so an argument of another type throws
' InvalidCastException at the cast. The registry pair reads and writes named values under a key
' through the Visual Basic registry proxy.
Imports Microsoft.Win32

Namespace RosterSettings
Partial Class ClockSettingsForm

    Friend Shared Function GetOnboardingCheck(ByVal target As Object) As Object
        Return DirectCast(target, ClockSettingsForm).chkEnableOnboarding
    End Function

    ''' <summary>Lets queued window messages (such as a repaint) run.</summary>
    Friend Shared Sub ProcessEvents()
        Application.DoEvents()
    End Sub

    Friend Shared Sub ShowDialogWith(ByVal form As Object, ByVal owner As Object)
        ' ShowDialog blocks until the dialog closes; the owner stays disabled while it is open.
        DirectCast(form, Form).ShowDialog(DirectCast(owner, IWin32Window))
    End Sub

    Friend Shared Function GetSharedSettings() As Object
        Return My.Computer
    End Function

    Friend Shared Function Is64BitOperatingSystem() As Boolean
        Return Environment.Is64BitOperatingSystem
    End Function

    ''' <summary>
    ''' A value name missing from an existing key gives back defaultValue.
    ''' </summary>
    Friend Shared Function GetRegistryValue(ByVal registry As Object, ByVal keyName As String, ByVal valueName As String, ByVal defaultValue As Object) As Object
        Return DirectCast(registry, Microsoft.VisualBasic.MyServices.RegistryProxy).GetValue(keyName, valueName, defaultValue)
    End Function

    Friend Shared Sub SetRegistryValue(ByVal registry As Object, ByVal keyName As String, ByVal valueName As String, ByVal value As Object, ByVal valueKind As RegistryValueKind)
        DirectCast(registry, Microsoft.VisualBasic.MyServices.RegistryProxy).SetValue(keyName, valueName, value, valueKind)
    End Sub

End Class
End Namespace
