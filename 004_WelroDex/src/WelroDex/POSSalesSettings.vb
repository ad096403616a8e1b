Namespace WelroDex
<Serializable()>
Public Class POSSalesSettings

#Region "Private Vars"

    Public PosInterfaceType As modEnums.enmSalesType

    Public PosUnitDepartmentMapping As clDeptCCPosUnitMapping

    Private _fixedCredentials As Boolean

    Private _fixedCredentialsList As clUnSortedList(Of modEnums.enmSalesType, clPOSInterfaceCredentials)

    Private _credentials As POSSalesSettings.clPOSInterfaceCredentials

    Private _servername As String

    Private _storecode As String

    Private _storeid As String

    Private _usingAPI As Boolean

#End Region

#Region "Public Properties"

    Public Property ServerName() As String
        Get
            Return _servername
        End Get
        Set(value As String)
            _servername = value
        End Set
    End Property

    Public Property StoreCode() As String
        Get
            Return _storecode
        End Get
        Set(value As String)
            _storecode = value
        End Set
    End Property

    Public Property StoreID As String
        Get
            Return _storeid
        End Get
        Set(value As String)
            _storeid = value
        End Set
    End Property

    Public Property UsingAPI() As Boolean
        Get
            Return _usingAPI
        End Get
        Set(value As Boolean)
            _usingAPI = value
        End Set
    End Property

    Public ReadOnly Property FixedCredentials As Boolean
        Get
            ' Only RALDEREX, Z_SOFTWARE and BLUIZE are added in the constructor, so only those
            ' providers report fixed logins.
            Return _fixedCredentialsList.ContainsKey(PosInterfaceType)
        End Get
    End Property

    Public Property Credentials As POSSalesSettings.clPOSInterfaceCredentials
        Get
            If Not FixedCredentials Then Return _credentials
            ' The fixed entry is returned as the same object, so edits to its properties change the
            ' fixed login. _credentials is left as it was for the providers without fixed logins.
            Return _fixedCredentialsList(PosInterfaceType)
        End Get
        Set(value As POSSalesSettings.clPOSInterfaceCredentials)
            ' While the selected provider has fixed logins, assignments are ignored without error.
            If Not FixedCredentials Then _credentials = value
        End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New()
        _storeid = ""
        ' The store code starts as "00001", while the server name and store ID start empty.
        _storecode = "00001"
        _servername = ""
        _usingAPI = False
        ' RALDEREX has fixed logins, so a new instance returns them from Credentials until the
        ' provider changes.
        PosInterfaceType = modEnums.enmSalesType.RALDEREX
        Dim creds As New clPOSInterfaceCredentials

        _fixedCredentialsList = New clUnSortedList(Of modEnums.enmSalesType, POSSalesSettings.clPOSInterfaceCredentials)
        creds = New POSSalesSettings.clPOSInterfaceCredentials
        With creds
            .Username = "##InsertDefaultUsername##"
            .Password = "##InsertDefaultPassword##"
        End With
        _fixedCredentialsList.Add(enmSalesType.RALDEREX, creds)
        creds = New POSSalesSettings.clPOSInterfaceCredentials
        With creds
            .Username = "pos.user@company.example"
            .Password = "##InsertZSoftwarePassword##"
        End With
        _fixedCredentialsList.Add(enmSalesType.Z_SOFTWARE, creds)
        creds = New POSSalesSettings.clPOSInterfaceCredentials
        With creds
            .Username = "##InsertBluizeUsername##"
            .Password = "##InsertBluizePassword##"
        End With
        _fixedCredentialsList.Add(enmSalesType.BLUIZE, creds)
        ' Providers with an entry here always use that login, and user-set credentials apply only
        ' to the others.
        _fixedCredentials = True
        _credentials = New POSSalesSettings.clPOSInterfaceCredentials
        PosUnitDepartmentMapping = New clDeptCCPosUnitMapping
    End Sub

#End Region

#Region "POS Interface Enum Conversion Functions"

    Public Shared Function SalesInterfaceNames() As List(Of String)
        Return New List(Of String) From {"Ralderex", "Z-Software", "BridaTo POS API",
                                         "Bluize", "myob", "DOSHII", "LOTS", "handl"
        }
    End Function

    Public Shared Function SalesInterfaceType(FromName As String) As modEnums.enmSalesType
        ' Matching ignores case, e.g. "BLUIZE" and "bluize" both give BLUIZE. Any unknown name
        ' returns RALDEREX, and Nothing throws at ToUpper.
        Select Case FromName.ToUpper
            Case UCase("Z-Software")
                Return enmSalesType.Z_SOFTWARE
            Case UCase("Bluize")
                Return enmSalesType.BLUIZE
            Case UCase("BridaTo POS API")
                Return enmSalesType.BRIDATO_API
            Case UCase("LOTS")
                Return enmSalesType.LOTS
            Case UCase("Ralderex")
                Return enmSalesType.RALDEREX
            Case UCase("DOSHII")
                Return enmSalesType.DOSHII
            Case UCase("handl")
                Return enmSalesType.HANDL
            Case UCase("myob")
                Return enmSalesType.MYOB
            Case Else
                Return enmSalesType.RALDEREX
        End Select
    End Function

    Public Shared Function SalesInterfaceName(FromType As modEnums.enmSalesType) As String
        Select Case FromType
            Case enmSalesType.Z_SOFTWARE
                Return "Z-Software"
            Case enmSalesType.BLUIZE
                Return "Bluize"
            Case enmSalesType.BRIDATO_API
                Return "BridaTo POS API"
            Case enmSalesType.LOTS
                Return "LOTS"
            Case enmSalesType.RALDEREX
                Return "Ralderex"
            Case enmSalesType.DOSHII
                Return "DOSHII"
            Case enmSalesType.HANDL
                Return "handl"
            Case enmSalesType.MYOB
                Return "myob"
            ' Values without a name give an empty string, which SalesInterfaceType then reads back
            ' as RALDEREX.
            Case Else
                Return ""
        End Select
    End Function

    Private Shared Function SalesInterFaceListAsDictionary() As Dictionary(Of enmSalesType, String)
        Dim dict As New Dictionary(Of modEnums.enmSalesType, String)
        Dim list As List(Of String) = POSSalesSettings.SalesInterfaceNames
        For i As Integer = 0 To list.Count - 1
            ' Dictionary.Add throws on a repeated key, so each name in SalesInterfaceNames must
            ' map to its own enum value. A name that falls through to RALDEREX would collide with
            ' "Ralderex".
            dict.Add(POSSalesSettings.SalesInterfaceType(list(i)), list(i))
        Next i
        Return dict
    End Function

    Public Shared Function SalesInterFaceListAsDataTable() As DataTable
        Dim interFaceDT As New DataTable
        With interFaceDT
            .Columns.Add("Interface Type", GetType(Integer))
            .Columns.Add("Interface Name", GetType(String))
        End With
        Dim newRow As DataRow
        Dim list As List(Of String) = POSSalesSettings.SalesInterfaceNames
        For i As Integer = 0 To list.Count - 1
            newRow = interFaceDT.NewRow
            ' The enum is stored as its Integer value to fit the column type.
            newRow("Interface Type") = SalesInterfaceType(list(i))
            newRow("Interface Name") = list(i)
            interFaceDT.Rows.Add(newRow)
        Next i
        Return interFaceDT
    End Function

#End Region

#Region "Unit Department Mapping (User specific)"

    ''' <summary>
    ''' Lists the units that their sales are linked onto one of the distinct departments selected in the cost centre form. 
    ''' </summary>
    Public Function CurrentLinkedDepts() As DataTable
        Dim retTable As New DataTable

        Dim distinctDepartments As List(Of String)
        With retTable
            .Columns.Add("Department Name", GetType(String))
            .Columns.Add("Unit Count", GetType(String))
        End With

        Dim LoopCounter2 As Integer
        Dim unitCount As Integer

        distinctDepartments = New List(Of String)
        Dim returnDeptToUse As Boolean = False
        For LoopCounter2 = 0 To _comodFiles.Depts.Items.Count - 1
            For LoopCounter = 0 To _comodFiles.Depts.Items.Count - 1
                If _comodFiles.Depts.Items(LoopCounter2).Name = _comodFiles.Depts.Items(LoopCounter).Name Then
                    returnDeptToUse = True
                    Exit For
                End If
            Next LoopCounter
            If returnDeptToUse Then
                distinctDepartments.Add(_comodFiles.Depts.Items(LoopCounter2).Name)
                returnDeptToUse = False
            End If
        Next LoopCounter2

        Dim returnArrayList As clUnSortedList(Of String, List(Of String))
        returnArrayList = PosUnitDepartmentMapping.PosUnits_By_Dept_Or_CC

        Dim LoopCounter3 As Long
        Dim loopcounter2Max As Long
        loopcounter2Max = returnArrayList.Count - 1

        Dim currentDeptPosUnitsCountString As String
        LoopCounter3 = 0
        Dim newRow2 As DataRow
        Dim deptFromArrayList As String

        While LoopCounter3 <= loopcounter2Max


            deptFromArrayList = returnArrayList.Keys(LoopCounter3)

            'the currently checked dept from the arraylist must correspond to one of the depts selected in the cost centre
            If distinctDepartments.Contains(deptFromArrayList) Then

                unitCount = returnArrayList(deptFromArrayList).Count
                ' The count is shown as text in brackets, e.g. three linked units give "(3)".
                currentDeptPosUnitsCountString = "(" & unitCount.ToString & ")"
                newRow2 = retTable.NewRow
                newRow2("Department Name") = deptFromArrayList
                newRow2("Unit Count") = currentDeptPosUnitsCountString
                retTable.Rows.Add(newRow2)

            End If

            LoopCounter3 += 1
        End While

        returnArrayList = Nothing

        'Return a datarow ordered by department name
        'Skip this if there is no data in the table
        If retTable.Rows.Count > 0 Then
            ' An empty filter keeps every row. The sort is ascending on "Department Name".
            retTable = retTable.Select("", "Department Name").CopyToDataTable
        End If

        Return retTable
    End Function

#End Region

#Region "Class to hold users credentials for each posInterface"

    ''' <summary>
    ''' Marked serializable because POSSalesSettings holds instances of it in its fields.
    ''' </summary>
    <Serializable()>
    Public Class clPOSInterfaceCredentials

        Private _username As String

        Private _password As String

        Public Sub New()
            _username = ""
            _password = ""
        End Sub

        Public Property Username() As String
            Get
                Return _username
            End Get
            Set(value As String)
                _username = value
            End Set
        End Property

        Public Property Password() As String
            Get
                Return _password
            End Get
            Set(value As String)
                _password = value
            End Set
        End Property

    End Class
#End Region

#Region "Mapping Class to assign depts that store Unit Ids in POS for sales processing"

    ''' <summary>
    ''' Marked serializable because POSSalesSettings holds an instance of it in
    ''' PosUnitDepartmentMapping.
    ''' </summary>
    <Serializable()>
    Public Class clDeptCCPosUnitMapping
        Private _PosUnits_By_Dept_Or_CC As clUnSortedList(Of String, List(Of String))
        Private _usesCostCentres As Boolean
        Private _defDeptorCC As String ''Used to track which cost centres
        '' or departments should
        '' have rosters processed against their linked in POS
        '' unit Id

#Region "Properties and Methods"

        Public Property UsesDepartments As Boolean
            Get
                ' Departments and cost centres share one flag, so setting either property also
                ' sets the other to the opposite value.
                Return Not _usesCostCentres
            End Get
            Set(value As Boolean)
                _usesCostCentres = Not value
            End Set
        End Property

        Public Property UsesCostCentres As Boolean
            Get
                Return _usesCostCentres
            End Get
            Set(value As Boolean)
                _usesCostCentres = value
            End Set
        End Property

        ''' <summary>
        ''' Gets/Sets a list of pos units related to the dept or costcentre.
        ''' WARNING: SET deletes any units previously assigned to dept or costcentre for posinterfaces to integrate into the payroll software
        ''' </summary>
        Public Property PosUnitsFor(Dept_Or_CC As String) As List(Of String)
            Get
                ' A key that is missing gives a new empty list that is not stored, so adding to it
                ' links nothing. Use AddUnitToDept_Or_CC instead.
                If _PosUnits_By_Dept_Or_CC.ContainsKey(Dept_Or_CC) Then Return _PosUnits_By_Dept_Or_CC(Dept_Or_CC)
                Return New List(Of String)
            End Get
            Set(value As List(Of String))
                If Not _PosUnits_By_Dept_Or_CC.ContainsKey(Dept_Or_CC) Then _PosUnits_By_Dept_Or_CC.Add(Dept_Or_CC, New List(Of String))
                ' The whole list is replaced. The empty list added above only creates the key.
                _PosUnits_By_Dept_Or_CC(Dept_Or_CC) = value
            End Set
        End Property

        ''' <summary>
        ''' Provides the full array of departments or costcentres to their respective list of units related to POS
        ''' </summary>
        ''' <returns>clUnSortedList(Of String, List(Of String))</returns>
        Public Property PosUnits_By_Dept_Or_CC As clUnSortedList(Of String, List(Of String))
            Get
                ' Recreated on read if it was set to Nothing, so callers of this property always
                ' get a list.
                If _PosUnits_By_Dept_Or_CC Is Nothing Then _PosUnits_By_Dept_Or_CC = New clUnSortedList(Of String, List(Of String))
                Return _PosUnits_By_Dept_Or_CC
            End Get
            Set(value As clUnSortedList(Of String, List(Of String)))
                _PosUnits_By_Dept_Or_CC = value
            End Set
        End Property

        Public Property DefDeptorCC As String
            Get
                Return _defDeptorCC
            End Get
            Set(value As String)
                _defDeptorCC = value
            End Set
        End Property

#End Region

#Region "Methods - Add/Remove an single POS Unit Id from a Cost centre or Dept"

        ''' <summary>
        ''' Method used to add a POS Unit Id to the list of linked units related to a dept or cost centre
        ''' </summary>
        ''' <param name="Dept_Or_CC">String - Unique name of the costcentre or department</param>
        ''' <param name="PosUnit">String - The Unit Id used in POS that will have sales processed into rosters for integration back into the payroll software</param>
        Public Sub AddUnitToDept_Or_CC(ByVal Dept_Or_CC As String,
                                       ByVal PosUnit As String)

            If Not PosUnits_By_Dept_Or_CC.ContainsKey(Dept_Or_CC) Then
                PosUnits_By_Dept_Or_CC.Add(Dept_Or_CC, New List(Of String))
            End If
            ' A unit already in this list is skipped, so each list holds no exact duplicates.
            If PosUnits_By_Dept_Or_CC(Dept_Or_CC).Contains(PosUnit) Then Return
            PosUnits_By_Dept_Or_CC(Dept_Or_CC).Add(PosUnit)

        End Sub

        ''' <summary>
        ''' Method used to remove one POS Unit Id from the list of linked units related to a dept or cost centre.
        ''' </summary>
        ''' <param name="Dept_Or_CC">String - Unique name of the costcentre or department</param>
        ''' <param name="PosUnit">String - The Unit Id used in POS that will have sales processed into rosters for integration back into the payroll software</param>
        Public Sub RemoveUnitFromDept_Or_CC(ByVal Dept_Or_CC As String,
                                                   ByVal PosUnit As String)
            If Not PosUnits_By_Dept_Or_CC.ContainsKey(Dept_Or_CC) Then Exit Sub
            If Not PosUnits_By_Dept_Or_CC(Dept_Or_CC).Contains(PosUnit) Then Exit Sub
            ' List.Remove takes only the first match. That is enough here, since adding never
            ' stores the same unit twice.
            PosUnits_By_Dept_Or_CC(Dept_Or_CC).Remove(PosUnit)
        End Sub

#End Region

#Region "Method - Does a posunitId exist in any of the linked depts or CC's"

        ''' <summary>
        ''' Returns the first department or cost centre in key order that holds the unit. A unit may
        ''' be linked to several, because adding never checks other keys.
        ''' </summary>
        Public Function PosUnitExists(ByVal PosUnitId As String,
                                      ByRef retDeptStr As String) As Boolean

            ' Cleared first so a miss always returns an empty department name rather than the
            ' caller's old value.
            retDeptStr = ""

            Dim LoopCounter, DeptCount As Integer
            Dim deptStr As String = ""
            Dim returnArrayList As clUnSortedList(Of String, List(Of String))
            returnArrayList = PosUnits_By_Dept_Or_CC 'Retrieve dictionary list already populated

            Dim LoopCounter2 As Long
            Dim loopcounter2Max As Long

            Dim returnToUse As Boolean = False
            DeptCount = returnArrayList.Keys.Count - 1 'number of pairs within the array

            LoopCounter = 0

            Do While LoopCounter <= DeptCount

                deptStr = returnArrayList.Keys(LoopCounter)
                loopcounter2Max = returnArrayList(deptStr).Count - 1

                LoopCounter2 = 0

                Do While LoopCounter2 <= loopcounter2Max

                    ' Units are compared case-insensitively here, while AddUnitToDept_Or_CC
                    ' removes duplicates with case-sensitive List.Contains, so "ab1" and "AB1" can
                    ' both be linked yet are found as one unit.
                    If returnArrayList(deptStr)(LoopCounter2).ToString.ToUpper = PosUnitId.ToUpper Then

                        retDeptStr = deptStr
                        returnToUse = True
                        Exit Do

                    End If

                    LoopCounter2 += 1

                Loop

                ' Exit Do above leaves only the inner loop, so this flag stops the outer loop at
                ' the first match.
                If returnToUse Then Exit Do

                LoopCounter += 1

            Loop

            If Not returnToUse Then
                Return False '' unit Id cannot be found in dept list
            Else
                Return True '' unit already linked into dept list
            End If

        End Function

#End Region

#Region "Clear the List"

        Public Sub Clear()
            ' Drops every department or cost centre mapping, not just the units of one key.
            Me._PosUnits_By_Dept_Or_CC.Clear()
        End Sub

#End Region

        Public Sub New()
            _PosUnits_By_Dept_Or_CC = New clUnSortedList(Of String, List(Of String))
            ' A new mapping links departments unless cost centres are requested.
            _usesCostCentres = False
            _defDeptorCC = ""
        End Sub

        Public Sub New(ByVal UseCostCenters As Boolean)
            _PosUnits_By_Dept_Or_CC = New clUnSortedList(Of String, List(Of String))
            _usesCostCentres = UseCostCenters
            _defDeptorCC = ""
        End Sub

    End Class

#End Region

End Class
End Namespace
