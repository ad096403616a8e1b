Namespace WelroDex
Public Module modFilesAreTheSame
    Public Function FilesAreTheSame( _
ByVal File1 As String, _
ByVal File2 As String) As Boolean

        ' If a file is missing, the files are not the same.
        If Not My.Computer.FileSystem.FileExists(File1) Then Return False
        If Not My.Computer.FileSystem.FileExists(File2) Then Return False

        ' Read the contents of the two files.
        Dim bytes1() As Byte = My.Computer.FileSystem.ReadAllBytes(File1)
        ' Both files are read whole into memory before comparing, so even files of different sizes
        ' are fully read.
        Dim bytes2() As Byte = My.Computer.FileSystem.ReadAllBytes(File2)

        ' Compare the file sizes. If they are not the same,
        ' the files are not the same.
        If bytes1.Length <> bytes2.Length Then Return False

        ' Otherwise, step through the files byte by byte
        ' and compare the bytes. If different, the
        ' files are not the same.
        For I = 0 To bytes1.Length - 1
            If bytes1(I) <> bytes2(I) Then Return False
        Next

        ' Two empty files also reach here, since the loop never runs, and count as the same.
        Return True
    End Function
End Module
End Namespace
