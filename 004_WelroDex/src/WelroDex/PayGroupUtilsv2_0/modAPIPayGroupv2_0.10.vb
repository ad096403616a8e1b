Imports ObsaTo.Core

Namespace WelroDex.PayGroupUtilsv2_0
Partial Public Module modAPIPayGroupv2_0

    ''' <summary>
    ''' Carries the site name and connection into the fetch callback that DoProcess runs, and
    ''' carries the results back out.
    ''' </summary>
    Private Class PayGroupResult
        Public SiteName As String
        Public IsActive As Boolean
        Public PayGroup As PayGroups
        Public PayGroups As List(Of PayGroups)
        Public PayGroupBatches As PayGroupBatches
        Public ErrorMessage As String
        Public BatchNames As List(Of String)
        Public HasError As Boolean
        Public CoreApi As ObsaTo.Core
    End Class

    ''' <summary>
    ''' Reads the PayGroups for a site.
    ''' </summary>
    ''' <param name="Form">The form to use for the parent of error messages.</param>
    ''' <param name="SiteName">The site name of the site on which to read.</param>
    ''' <param name="outPayGroups">The output PayGroups list.</param>
    ''' <param name="ReEnableControlsOnSuccess">If true, tells the _comodLockForm to re-enable any disabled controls after running.</param>
    ''' <returns>True if successful, otherwise false.</returns>
    Public Function ReadBatches(Form As Form, SiteName As String, ByRef outPayGroups As List(Of PayGroups), Optional ReEnableControlsOnSuccess As Boolean = True, Optional SuppressAllErrorMessages As Boolean = False) As Boolean
        Dim x As New PayGroupResult
        x.SiteName = SiteName
        ' The batch reads set IsActive to True, while Read leaves it at its default of False.
        x.IsActive = True
        x.CoreApi = _comodMain.BridaToAPIv2_0
        ' Passes the form to lock and both option flags straight through to DoProcess.
        Dim W As PayGroupResult = _comodLockForm.DoProcess(Form, AddressOf FetchPayGroupBatches, x, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)

        If W IsNot Nothing Then
            If Not W.HasError Then
                If Not SuppressAllErrorMessages Then
                    MessageBox.Show(Form, W.ErrorMessage, My.Application.Info.AssemblyName)
                End If
                Return False
            Else
                outPayGroups = W.PayGroups
                If Not SuppressAllErrorMessages Then
                    If W.BatchNames.Count > 0 Then
                        Dim Msg As String = ""
                        For b As Integer = 0 To W.BatchNames.Count - 1
                            ' The first name is added without a separator and each later one after
                            ' a newline, so "A" and "B" give "A", a newline, then "B".
                            Msg &= If(Msg = "", "", vbNewLine) & W.BatchNames(b)
                        Next

                        MessageBox.Show(Form, Msg, My.Application.Info.AssemblyName)
                    End If
                End If
                Return True
            End If
        Else
            ' A Nothing result returns False with no message here, and outPayGroups keeps whatever
            ' value the caller passed in.
            Return False
        End If

    End Function

    ''' <summary>
    ''' Read PayGroups for a site without a form to lock.
    ''' </summary>
    ''' <param name="WL">The BridaTo Cloud connection to use for reading.</param>
    ''' <param name="SiteName">The name of the site to read from.</param>
    ''' <param name="outPayGroups">The PayGroups read.</param>
    ''' <param name="outError">The error message if any occurred.</param>
    ''' <returns>True if succeeded, otherwise false.</returns>
    Public Function Read(WL As ObsaTo.Core, SiteName As String, ByRef outPayGroups As PayGroups, ByRef outError As String) As Boolean
        Dim x As New PayGroupResult
        x.SiteName = SiteName
        x.CoreApi = WL
        ' With no form, nothing is locked, and errors are always reported by DoProcess because
        ' suppression is False.
        Dim W As PayGroupResult = _comodLockForm.DoProcess(Nothing, AddressOf FetchPayGroups, x, "", "", False, True, False)

        If W IsNot Nothing Then
            If Not W.HasError Then
                outError = W.ErrorMessage
                Return False
            Else
                ' This overload returns the single PayGroup rather than the list.
                outPayGroups = W.PayGroup
                Return True
            End If
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Reads the PayGroups for a site without a form to lock.
    ''' </summary>
    ''' <param name="WL">The API connection to use for reading.</param>
    ''' <param name="SiteName">The site name of the site on which to read.</param>
    ''' <param name="outPayGroups">The output PayGroups list.</param>
    ''' <returns>True if successful, otherwise false.</returns>
    Public Function ReadBatches(WL As ObsaTo.Core, SiteName As String, ByRef outPayGroups As List(Of PayGroups), ByRef outError As String) As Boolean
        Dim x As New PayGroupResult
        x.SiteName = SiteName
        x.IsActive = True
        x.CoreApi = WL
        Dim W As PayGroupResult = _comodLockForm.DoProcess(Nothing, AddressOf FetchPayGroupBatches, x, "", "", False, True, False)
        If W IsNot Nothing Then
            If Not W.HasError Then
                outError = W.ErrorMessage

                Return False
            Else
                outPayGroups = W.PayGroups
                If W.BatchNames.Count > 0 Then
                    Dim Msg As String = ""
                    For b As Integer = 0 To W.BatchNames.Count - 1
                        Msg &= If(Msg = "", "", vbNewLine) & W.BatchNames(b)
                    Next

                    ' On success outError holds the batch notes, so callers should test the return
                    ' value rather than whether outError is empty. When there are no notes,
                    ' outError keeps its incoming value.
                    outError = Msg
                End If
                Return True
            End If
        Else
            Return False
        End If

    End Function

End Module
End Namespace
