' Records an exception under a caller-supplied site name and reports whether it was recorded. Log
' packs the inputs into an ErrorContext and hands them to _comodLockForm.DoProcess with the form.
' DoProcess runs LogErrorRoutine through a lambda, which returns a fresh ErrorContext with the
' outcome. A failure shows its ErrorMessage unless messages are suppressed.
Imports WelroDex.MessageBox

Namespace WelroDex.ErrorUtilsv2_0
Public Module modAPIErrorv2_1

    Public Function Log(Form As Form, SiteName As String, Exception As Exception, Optional ReEnableControlsOnSuccess As Boolean = True, Optional SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim oParams As New ErrorContext
        oParams.SiteName = SiteName
        oParams.Exception = Exception

        ' The lambda casts the Object parameter back to ErrorContext, and the Object result is
        ' cast back to ErrorContext the same way.
        Dim oResult As ErrorContext = CType(_comodLockForm.DoProcess(Form, Function(pfnUpdatePercentage As _comodLockForm.delUpdatePercentage, oRoutineParams As Object) As Object
                                                                               Return LogErrorRoutine(pfnUpdatePercentage, CType(oRoutineParams, ErrorContext))
                                                                           End Function, oParams, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages), ErrorContext)

        ' A Nothing result counts as not logged and shows no message.
        If oResult Is Nothing Then
            Return False
        Else
            If oResult.IsLogged Then
                Return True
            Else
                ' Only the failure path shows a message, with the assembly name as its title.
                If SuppressAllErrorMessages = False Then
                    Dim oRes = Show(Form, oResult.ErrorMessage, My.Application.Info.AssemblyName)
                End If
                Return False
            End If
        End If
    End Function

    Private Function LogErrorRoutine(pfnUpdatePercentage As _comodLockForm.delUpdatePercentage, oParams As ErrorContext) As ErrorContext
        Dim oResult As New ErrorContext

        Dim oVersion = My.Application.Info.Version

        ' The assembly name and all four version parts go with the error, and the returned Boolean
        ' becomes IsLogged.
        oResult.IsLogged = _comodMain.BridaToAPIv2_0.LogError(oParams.SiteName, My.Application.Info.AssemblyName, oVersion.Major, oVersion.Minor, oVersion.Build, oVersion.Revision, oParams.Exception, oResult.ErrorMessage)

        Return oResult
    End Function

    ''' <summary>
    ''' Carries the inputs (SiteName, Exception) in and the outcome (ErrorMessage, IsLogged) back
    ''' out.
    ''' </summary>
    Private Class ErrorContext
        Public SiteName As String
        Public Exception As Exception
        Public ErrorMessage As String
        Public IsLogged As Boolean
    End Class
End Module

End Namespace
