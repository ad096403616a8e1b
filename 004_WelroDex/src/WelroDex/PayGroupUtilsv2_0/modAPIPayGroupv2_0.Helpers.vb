Namespace WelroDex.PayGroupUtilsv2_0
Partial Public Module modAPIPayGroupv2_0
    ''' <summary>True when the list exists and holds at least one entry.</summary>
    Private Function ArrayLenInitialized(ByVal items As System.Collections.ICollection) As Boolean
        Return items IsNot Nothing AndAlso items.Count > 0
    End Function
End Module
End Namespace
