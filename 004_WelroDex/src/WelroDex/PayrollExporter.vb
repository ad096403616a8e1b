Namespace WelroDex
Partial Public Class PayrollExporter

    Private _Tsk As Integer
    Private _registrationLine1 As String
    Private _registrationLine2 As String
    Private _timeSheetInfo As clDBTSInfo
    Private _detailSection As clPrintData.SectionDetail
    Private _correctionsSection As clPrintData.SectionDetail
    Private _printTitle As String

    Public Sub New()
        ' Starts at -1 rather than the Integer default of 0.
        _Tsk = -1
    End Sub

    Public Event Progress_Changed As Progress_ChangedEventHandler
    ''' <summary>
    ''' Listeners handle this to supply a staff member's file.
    ''' </summary>
    Public Event GetStaffFile As GetStaffFileEventHandler

    Friend Shared Function WrapIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ' The mapping codes of the Accrivia export that mark a split as an allowance, overtime or
    ' sick leave (the file's three flag columns carry the same words).
    Public Const ToCustom As String = "Allowance"
    Public Const ToSick As String = "Overtime"
    Public Const ToAnnual As String = "Sick Leave"

    ''' <summary>The pay level being exported; -1 while none is chosen (each store run resets it).</summary>
    Private Pay_Level As Integer = -1

    Friend Shared Function CreateDB(ByVal form As Form, ByVal payrollFormat As modEnums.enmPayrollFormat) As IAppInfo
        Return DialogLauncher.PayrollDatabaseFactory.CreateDatabase(form, payrollFormat)
    End Function

    Friend Shared Function GetAppTitle(ByVal db As Object) As String
        Return DirectCast(db, IAppInfo).App_Title
    End Function

    ''' <summary>The text with the characters a file name cannot hold taken out.</summary>
    Friend Shared Function SanitizeFileName(ByVal text As Object) As String
        Return StringUtility.StringExtensions.RemoveInvalidFileNameChars(CStr(text))
    End Function

    Friend Shared Sub FinaliseStore(ByVal db As Object, ByVal mappings As clGlobalSettings.MyobSettings)
        DirectCast(db, IAppInfo).Finalise(mappings)
    End Sub

    Friend Shared Function RowHasAdjustments(ByVal row As Object) As Boolean
        Return DirectCast(row, clSubmitted.clRow).HasAdjustments
    End Function

    ''' <summary>What an exporter's OutputType reports it produces, shown with the export.</summary>
    Public NotInheritable Class eOutputType
        Private Sub New()
        End Sub
        ' Files written to a folder.
        Public Const FileSystem As String = "Files"
    End Class
End Class
End Namespace
