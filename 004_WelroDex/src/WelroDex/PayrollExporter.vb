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
End Class
End Namespace
