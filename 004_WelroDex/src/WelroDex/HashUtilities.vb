Namespace WelroDex
''' <summary>
''' The 32-bit FNV-1a hash of a string's characters, as the compiler uses to pick a Select Case
''' branch on string values; Nothing hashes like "".
''' </summary>
Friend Module HashUtilities
    Friend Function ComputeStringHash(ByVal s As String) As UInteger
        Dim hash As UInteger = 2166136261UI
        If s IsNot Nothing Then
            For Each c As Char In s
                hash = CUInt((CULng(hash Xor CUInt(AscW(c))) * 16777619UL) And &HFFFFFFFFUL)
            Next
        End If
        Return hash
    End Function
End Module
End Namespace
