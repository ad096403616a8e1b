Imports System.Reflection

Namespace WelroDex
''' <summary>
''' Assemblies shipped inside the program as embedded resources: Load reads one into memory, and
''' Get hands it to the AssemblyResolve handler when the runtime asks for it by name.
''' </summary>
Public NotInheritable Class EmbeddedAssembly

    Private Shared ReadOnly _loaded As New Dictionary(Of String, Assembly)(StringComparer.OrdinalIgnoreCase)

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Loads the assembly held in the named manifest resource of the program. An empty or unknown
    ''' resource name loads nothing. FileName is the name the assembly has on disk.
    ''' </summary>
    Public Shared Sub Load(ByVal EmbeddedResource As String, ByVal FileName As String)
        If String.IsNullOrEmpty(EmbeddedResource) Then Exit Sub
        Dim owner As Assembly = GetType(EmbeddedAssembly).Assembly
        Using stm As IO.Stream = owner.GetManifestResourceStream(EmbeddedResource)
            If stm Is Nothing Then Exit Sub
            Dim data(CInt(stm.Length) - 1) As Byte
            Dim read As Integer = 0
            While read < data.Length
                Dim n As Integer = stm.Read(data, read, data.Length - read)
                If n <= 0 Then Exit While
                read += n
            End While
            Dim asm As Assembly = Assembly.Load(data)
            SyncLock _loaded
                _loaded(asm.FullName) = asm
            End SyncLock
        End Using
    End Sub

    ''' <summary>
    ''' The loaded assembly with this full name, or Nothing.
    ''' </summary>
    Public Shared Function [Get](ByVal AssemblyFullName As String) As Assembly
        SyncLock _loaded
            Dim asm As Assembly = Nothing
            If AssemblyFullName IsNot Nothing AndAlso _loaded.TryGetValue(AssemblyFullName, asm) Then Return asm
        End SyncLock
        Return Nothing
    End Function

End Class
End Namespace
