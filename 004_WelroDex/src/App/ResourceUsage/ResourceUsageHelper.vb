Namespace App.ResourceUsage
Module ResourceUsageHelper

#Region "GUI Resources"
    Public Declare Function GetGuiResources Lib "user32" (ByVal p0 As IntPtr, ByVal p1 As Int32) As Integer
    Public Function CountCurrentProcessUserObjects() As Integer
        ' Flag 1 selects USER objects, not GDI (0); zero means failure.
        Return GetGuiResources(System.Diagnostics.Process.GetCurrentProcess.Handle, 1)
    End Function
#End Region

End Module
End Namespace
