' Counts the USER objects held by the current process by passing its handle to the Win32
' GetGuiResources call.
Namespace App.ResourceUsage
Module ResourceUsageHelper

#Region "GUI Resources"
    Public Declare Function GetGuiResources Lib "user32" (ByVal p0 As IntPtr, ByVal p1 As Int32) As Integer
    Public Function CountCurrentProcessUserObjects() As Integer
        Using currentProcess As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
            ' Flag 1 selects USER objects rather than GDI objects, and Using disposes the Process
            ' wrapper once the count is read.
            Return GetGuiResources(currentProcess.Handle, 1)
        End Using
    End Function
#End Region

End Module
End Namespace
