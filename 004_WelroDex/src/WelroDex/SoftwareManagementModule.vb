Namespace WelroDex
''' <summary>
''' Time texts for the strips' tooltips.
''' </summary>
Public Module SoftwareManagementModule

    ''' <summary>
    ''' A time given as minutes since midnight, written as the clock marks show it elsewhere
    ''' (clTime.ToString: "09a", "05:30p").
    ''' </summary>
    Public Function ConvertIntToTimeIntMS(ByVal MinutesSinceMidnight As Integer) As String
        Return New clTime(MinutesSinceMidnight).ToString()
    End Function
End Module
End Namespace
