' Provides a disposable helper that shows the wait cursor on a control while it is alive, and a
' serializable department list built on clGarviDexSettings.clDepartments. Departments are added
' with or without GPS values, then looked up by exact name match. Lookup returns either an index
' or a yes/no answer.
Namespace WelroDex
Public Class DelayCursor
    Implements IDisposable
    Private ctrl As Control
    Private SaveCursor As Cursor
    Private disposed As Boolean
    ''' <summary>
    ''' Shows the wait cursor over the control until this is disposed, then puts its cursor back.
    ''' </summary>
    Public Sub New(ByVal ctrl As Control)
        Me.ctrl = ctrl
        ' The cursor is saved before it is replaced, so Dispose can restore whatever the control
        ' showed before, not just the default.
        SaveCursor = ctrl.Cursor
        ctrl.Cursor = Cursors.WaitCursor
    End Sub
    ''' <summary>
    ''' The cursor is restored only when disposing is True and this is the first call.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
            If disposing Then
                ctrl.Cursor = SaveCursor
            End If
        End If
        ' Setting the flag after the first call makes later Dispose calls do nothing, so the saved
        ' cursor is not applied twice.
        disposed = True
    End Sub
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
End Class
<Serializable()>
Public Class clDepartments
    Public Items As clGarviDexSettings.clDepartments
    Public Use As Boolean
    Public CentralControl As Boolean
    Public Audit As clAudit
    Public Sub New()
        Items = New clGarviDexSettings.clDepartments
        Audit = New clAudit
    End Sub
    Public Sub Add(ByVal Name As String, ByVal PayrollCode As String, ByVal ParallelPayrollCode As String, ByVal Ratio As Integer, ByVal MaxHours As Single)
        Dim Item As clGarviDexSettings.clDepartment
        Item = New clGarviDexSettings.clDepartment
        Item.Name = Name
        Item.MYOBJob = PayrollCode
        Item.ParallelMYOBJob = ParallelPayrollCode
        Item.Ratio = Ratio
        Item.MaxHours = MaxHours
        ' GPS values are kept as strings, so this overload stores "0" for both coordinates.
        Item.GPSx = CStr(0)
        Item.GPSy = CStr(0)
        Items.Add(Item)
    End Sub
    Public Sub Add(ByVal Name As String, ByVal PayrollCode As String, ByVal ParallelPayrollCode As String, ByVal GPSx As String, ByVal GPSy As String, ByVal Ratio As Integer, ByVal MaxHours As Single)
        Dim Item As clGarviDexSettings.clDepartment
        Item = New clGarviDexSettings.clDepartment
        Item.Name = Name
        Item.MYOBJob = PayrollCode
        Item.ParallelMYOBJob = ParallelPayrollCode
        Item.Ratio = Ratio
        Item.MaxHours = MaxHours
        Item.GPSx = GPSx
        Item.GPSy = GPSy
        Items.Add(Item)

    End Sub
    ''' <summary>
    ''' Scans from the start and returns the first position whose Name equals the argument. If names
    ''' repeat, later duplicates are never found. If nothing matches, including on an empty list, it
    ''' returns -1.
    ''' </summary>
    Public Function IndexOf(ByVal Name As String) As Integer
        Dim result As Integer
        Dim i As Integer
        result = -1
        For i = 0 To Items.Count - 1
            If Items(i).Name = Name Then
                result = i
                Exit For
            End If
        Next
        Return result
    End Function
    Public Function GetAllDepartmentNames() As List(Of String)
        Dim result = New List(Of String)()
        For i = 0 To Items.Count - 1
            result.Add(Items.Item(i).Name)
        Next
        Return result
    End Function
    ''' <summary>
    ''' Result starts as False and is set only on a match, so this gives the same answer as
    ''' IndexOf(Department) &gt;= 0.
    ''' </summary>
    Public Function IsValidDepartment(ByVal Department As String) As Boolean
        Dim Result As Boolean
        Dim iCounter As Integer
        Dim iMax As Integer
        iCounter = 0
        iMax = Items.Count - 1
        While (iCounter <= iMax)
            If (Items.Item(iCounter).Name = Department) Then
                Result = True
                Exit While
            End If
            iCounter = iCounter + 1
        End While
        Return Result
    End Function
End Class
End Namespace
