' Implements the payroll exporter's application-info contract for Reckon Hosted. Per-run state
' lives in private fields, and per-employee lines are built up in a list whose positions
' FindOrCreate returns. Initialise records the form and the period end date. DirectConnect and
' Begin_Transaction report success without doing any work. The shared helpers forward to a string
' table, a message box, a Reckon API bridge and a timesheet, or cast time-tracking results to
' reach their entity references and list IDs.
Option Strict Off
Option Explicit On 

Imports WelroDex.basAPI
Imports WelroDex.basCommon

Namespace WelroDex
Partial Public Class clDB_Reckon_Hosted : Implements PayrollExporter.IAppInfo

    Private _parentForm As Form
    Private _existingEmployees As QBXML
    Private _employeeInfoXml As QBXML
    Private _employeeInfo As clDBEmpInfo
    Private _payrollWageResponse As QBXML
    Private _classQueryXml As QBXML
    Private _itemServiceResponse As QBXML
    Private _customerQueryXml As QBXML
    ''' <summary>
    ''' FindOrCreate searches and appends here, so this list must be assigned before it is called.
    ''' Indexes it returns stay valid only while nothing is removed or inserted ahead of them.
    ''' </summary>
    Private _employeeLines As List(Of clEmpLines)
    ''' <summary>
    ''' Holds only the date part, because Initialise strips the time.
    ''' </summary>
    Private _periodEndDate As Date
    Private _isWeekly As Boolean
    Private _progressCallback As PayrollExporter.delChangeProgress
    Private _currentEmployeeIndex As Integer
    Private _companyFilePath As String


    ' find in list or create new one at given array location 
    Public Function FindOrCreate(UID As String, FullName As String, IsSupplier As Boolean) As Integer
        Dim i As Integer
        Dim EmpLine As clEmpLines

        ' This is a linear search by UID, and the first match wins. With UIDs "A" and "B" stored,
        ' "B" returns 1, while "C" is appended and returns 2.
        For i = 0 To _employeeLines.Count - 1
            If _employeeLines(i).UID = UID Then
                Return i
            End If
        Next

        EmpLine = New clEmpLines
        EmpLine.UID = UID
        EmpLine.FullName = FullName
        ' FullName and IsSupplier are only set on creation. A later call with the same UID but a
        ' different name keeps the first values.
        EmpLine.IsSupplier = IsSupplier

        _employeeLines.Add(EmpLine)

        Return _employeeLines.Count - 1

    End Function

    '___________________________________________________________ INTERFACE MEMBERS


    Public ReadOnly Property App_Title() As String Implements PayrollExporter.IAppInfo.App_Title
        Get
            Return gcON_RECKON_HOSTED
        End Get
    End Property

    Public Function DirectConnect() As Boolean Implements PayrollExporter.IAppInfo.DirectConnect
        Return True
    End Function

    Public Function Initialise(ByRef Form As System.Windows.Forms.Form, Mappings As clGlobalSettings.MyobSettings, ByRef inoutPreviousPath As String, PeriodEndDate As Date) As Boolean Implements PayrollExporter.IAppInfo.Initialise

        ' Formatting to a short date string and parsing it back drops the time of day, so 5:30 PM
        ' becomes midnight of the same day. The round trip relies on the current culture
        ' formatting and parsing dates the same way.
        _periodEndDate = CDate(PeriodEndDate.ToShortDateString)
        _parentForm = Form
        Return True

    End Function

    Public Function Begin_Transaction(ByRef outError As String) As Boolean Implements PayrollExporter.IAppInfo.Begin_Transaction
        Return True

    End Function

    Friend Shared Function GetResourceString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function ShowMessage(ByVal owner As IWin32Window, ByVal text As String, Optional ByVal Style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal caption As Object = Nothing) As DialogResult
        Return Global.MessageDialogs.MessageBoxCompat.ShowMessage(owner, text, Style, caption)
    End Function

    Friend Shared Function GetTimeTrackingEntityRef(ByVal target As Object) As Object
        ' DirectCast throws InvalidCastException when target is not a TimeTrackingRet. The same
        ' holds for EntityRef below.
        Return DirectCast(target, TimeTrackingRet).EntityRef
    End Function

    Friend Shared Function GetEntityListId(ByVal target As Object) As Object
        Return DirectCast(target, EntityRef).ListID
    End Function

    ' Helpers for the Reckon Hosted exchange.

    Private Const gcON_RECKON_HOSTED As String = "Reckon Hosted"

    ''' <summary>Takes the company file and the payroll sign-in held in the mappings for the requests that follow.</summary>
    Private Shared Sub SaveMappings(ByVal companyFile As String, ByVal mappings As clGlobalSettings.MyobSettings)
        Payroll.Integration.ReckonApiBridge.LoadPayrollCredentials(companyFile, mappings)
    End Sub

    ''' <summary>The employee whose record ID is the Reckon list ID, or -1.</summary>
    Private Shared Function FindEmployeeIndex(ByVal staff As clDBEmpInfo, ByVal listId As Object) As Integer
        Return staff.IndexOf(CStr(listId))
    End Function

    Private Shared Function GetPayrollItemWageRefName(ByVal wageRef As PayrollItemWageRef) As String
        ' A missing wage reference yields an empty name, so callers can compare names without
        ' checking for Nothing.
        If wageRef Is Nothing Then Return ""
        Return wageRef.FullName
    End Function

    Private Shared Sub AddTimeSheetEntry(ByVal timesheet As clDBTSInfo, ByVal lastName As String, ByVal firstName As String, ByVal payrollCategory As String, ByVal units As Single)
        timesheet.Add(lastName, firstName, payrollCategory, units)
    End Sub
End Class
End Namespace
