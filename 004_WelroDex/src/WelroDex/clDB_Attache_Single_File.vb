Namespace WelroDex
''' <summary>
''' The Attache export that writes every site into a single file. Each site's lines are built by
''' clDB_Attache exactly as for ATTACHE, into a working folder of this export's own, and gathered
''' here; Finalise writes them all at once to the folder chosen at the start, under the file name
''' the sites share, where clDB_Attache would have each site replace the one before.
''' </summary>
Public Class clDB_Attache_Single_File
    Inherits clDB_Attache
    Implements PayrollExporter.IAppInfo

    Private _form As Form
    Private _targetPath As String
    Private _workPath As String
    Private _fileName As String = ""
    Private ReadOnly _data As New System.Text.StringBuilder

    ''' <summary>
    ''' Asks for the output folder once, when there is no previous path, and hands clDB_Attache
    ''' the working folder instead.
    ''' </summary>
    Public Shadows Function Initialise(ByRef Form As System.Windows.Forms.Form, _
                                       ByVal Mappings As clGlobalSettings.MyobSettings, _
                                       ByRef inoutPreviousPath As String, _
                                       ByVal PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise
        _form = Form
        _targetPath = inoutPreviousPath
        If _targetPath = Nothing Then
            Dim fbd As New FolderBrowserDialog
            fbd.Description = "Select path for output text files"
            If fbd.ShowDialog(Form) = Windows.Forms.DialogResult.Cancel Then
                Return False
            End If
            _targetPath = fbd.SelectedPath
        End If

        _workPath = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName())
        System.IO.Directory.CreateDirectory(_workPath)
        _data.Clear()
        _fileName = ""
        Dim workPath As String = _workPath
        Return MyBase.Initialise(Form, Mappings, workPath, PeriodEndDate)
    End Function

    ''' <summary>
    ''' Builds the site's lines through clDB_Attache and adds them to the single file's text. A
    ''' site that clDB_Attache skips adds nothing.
    ''' </summary>
    Public Shadows Function Finish_Current_Store(ByVal SiteName As String, _
                                                 ByVal FullSiteName As String, _
                                                 ByVal RunningParallel As Boolean, _
                                                 ByVal PayrollFormat As modEnums.enmPayrollFormat, _
                                                 ByVal Mappings As clGlobalSettings.MyobSettings, _
                                                 ByVal useSubmit As clSubmitted, _
                                                 ByVal Success As Boolean, _
                                                 ByVal ComparisonOnly As Boolean, _
                                                 ByVal Departments As clDepartments, _
                                                 ByVal Allowances As ObsaTo.Core.APIDictionaryList(Of String, ObsaTo.Core.Allowance), _
                                                 ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Finish_Current_Store
        If Not MyBase.Finish_Current_Store(SiteName, FullSiteName, RunningParallel, PayrollFormat, Mappings, useSubmit, Success, ComparisonOnly, Departments, Allowances, outError) Then
            Return False
        End If
        For Each siteFile As String In System.IO.Directory.GetFiles(_workPath)
            _fileName = System.IO.Path.GetFileName(siteFile)
            _data.Append(My.Computer.FileSystem.ReadAllText(siteFile, System.Text.Encoding.ASCII))
            System.IO.File.Delete(siteFile)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes the gathered lines of every site to the one file and removes the working folder.
    ''' Nothing is written when no site produced a file.
    ''' </summary>
    Public Shadows Sub Finalise(ByVal Mappings As clGlobalSettings.MyobSettings) Implements PayrollExporter.IAppInfo.Finalise
        Try
            If _fileName <> "" Then
                Dim folder As String = _targetPath
                If folder.Substring(folder.Length - 1) <> "\" Then folder &= "\"
                My.Computer.FileSystem.WriteAllText(folder & _fileName, _data.ToString, False, System.Text.Encoding.ASCII)
            End If
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(_form, "Error writing file '" & _fileName & "'." & vbNewLine & vbNewLine & "Error is: " & ex.Message, MsgBoxStyle.OkOnly, Nothing)
        Finally
            If _workPath <> "" AndAlso System.IO.Directory.Exists(_workPath) Then System.IO.Directory.Delete(_workPath, True)
        End Try
    End Sub

End Class
End Namespace
