Namespace Startup
''' <summary>
''' Called where a step has nothing to do in this build (a refresh hook with no listener, an
''' empty branch kept for its comment).
''' </summary>
Friend Module Placeholder
    Public Sub DoNothing()
    End Sub
End Module
End Namespace
