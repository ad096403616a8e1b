' Keeps extra per-staff data in Items, a list of Entry records keyed by staff Code, and exposes
' each field as a property indexed by code or staff record. Every lookup is a linear scan that
' uses the first Entry whose Code matches. For an unknown code, getters return a fallback value
' without storing it. Most setters append a new Entry when the code is missing, but the
' ShiftTemplate and ShiftTemplateStartDate setters do nothing. Scanner IDs are handed out lazily
' from the shared NextScannerID counter and are checked against the IDs already in Items so that
' none is reused.
Namespace WelroDex
Partial Public Class clStaffExt

    ''' <summary>
    ''' Reverse lookup of ScannerID that returns the first matching Code, or an empty string when no
    ''' Entry has that ID. Passing 0 matches the first entry whose ID is still 0, meaning one that
    ''' was never assigned.
    ''' </summary>
    Public ReadOnly Property StaffCodeWithScannerID(ScannerID As Integer) As String
        Get
            For pscan As Integer = 0 To Items.Count - 1
                If Items(pscan).ScannerID = ScannerID Then
                    Return Items(pscan).Code
                End If
            Next
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Reading this property can change state. A known code whose ScannerID is still 0 gets the
    ''' next free ID, and an unknown code gets a new Entry holding one, so later reads of the same
    ''' code return that ID.
    ''' </summary>
    Public ReadOnly Property ScannerID(StaffCode As String, gStaff As clStaff) As Integer
        Get
            For pscan As Integer = 0 To Items.Count - 1
                If Items(pscan).Code = StaffCode Then
                    If Items(pscan).ScannerID = 0 Then
                        ' NextScannerID is first moved past any ID already taken. After use it is
                        ' raised by one, so the next assignment starts above it.
                        NextScannerID = CheckScannerIDDoesNotAlreadyExist(NextScannerID)
                        Items(pscan).ScannerID = NextScannerID
                        NextScannerID += 1
                    End If
                    Return Items(pscan).ScannerID
                End If
            Next
            Dim NewEntry As New Entry
            NextScannerID = CheckScannerIDDoesNotAlreadyExist(NextScannerID)
            NewEntry.ScannerID = NextScannerID
            NewEntry.Code = StaffCode
            Items.Add(NewEntry)
            NextScannerID += 1
            Return NewEntry.ScannerID

        End Get
    End Property
    ''' <summary>
    ''' Returns the smallest value at or above ScannerID that no Entry holds, with 0 also counted as
    ''' taken. For example, with IDs 3, 4 and 6 in Items and ScannerID 3, the values 3 and 4 are
    ''' skipped and 5 is returned. The caller then sets NextScannerID to 6, which the next call
    ''' moves on to 7.
    ''' </summary>
    Private Function CheckScannerIDDoesNotAlreadyExist(ScannerID As Integer) As Integer
        Dim pscan As Integer
        Dim CheckValue As Integer = ScannerID
        Dim orig As Integer = CheckValue
        Dim FoundList As New List(Of Integer)
        ' Seeding the list with 0 keeps 0, the marker for an unassigned ID, from ever being
        ' returned.
        FoundList.Add(0)
        For tStaff = Items.Count - 1 To 0 Step -1


            If Not Items(tStaff).ScannerID = 0 Then
                If Not FoundList.Contains(Items(tStaff).ScannerID) Then
                    FoundList.Add(Items(tStaff).ScannerID)
                End If
            End If


        Next
        FoundList.Sort()
        Dim TookMax As Integer = FoundList(FoundList.Count - 1)
        While FoundList.Contains(CheckValue)
            CheckValue += 1
        End While
        ScannerID = CheckValue
        Return ScannerID
    End Function

    ''' <summary>
    ''' An unknown code yields a fresh empty list that is not stored, so anything added to it is
    ''' lost. The setter ignores unknown codes rather than creating an Entry.
    ''' </summary>
    Public Property ShiftTemplate(StaffCode As String) As List(Of clShiftTemplate)
        Get
            For pscan As Integer = 0 To Items.Count - 1
                If Items(pscan).Code = StaffCode Then
                    Return Items(pscan).ShiftTemplate
                End If
            Next
            Dim gSTList As New List(Of clShiftTemplate)


            Return gSTList
        End Get
        Set(ByVal value As List(Of clShiftTemplate))
            For pscan As Integer = 0 To Items.Count - 1
                If Items(pscan).Code = StaffCode Then
                    Items(pscan).ShiftTemplate = value
                    Exit Property
                End If
            Next
        End Set
    End Property

    Public Property ShiftTemplateStartDate(StaffCode As String) As Date
        Get
            For pscan As Integer = 0 To Items.Count - 1

                If Items(pscan).Code = StaffCode Then
                    Return Items(pscan).ShiftTemplateStartDate
                End If
            Next
            ' Unknown codes read as the current date and time, so two reads can differ. The setter
            ' below ignores unknown codes.
            Return Now


        End Get
        Set(ByVal value As Date)
            For pscan As Integer = 0 To Items.Count - 1
                If Items(pscan).Code = StaffCode Then
                    Items(pscan).ShiftTemplateStartDate = value
                    Exit Property
                End If
            Next

        End Set
    End Property
    Public Property EmployeeQualifications(StaffCode As String) As List(Of clEmployeeQualifications)
        Get
            For pscan As Integer = 0 To Items.Count - 1
                If Items(pscan).Code = StaffCode Then
                    Return Items(pscan).EmployeeQualifications
                End If
            Next
            ' Unknown codes get an empty list that is not stored. Unlike ShiftTemplate, the setter
            ' below appends a new Entry for them.
            Return New List(Of clEmployeeQualifications)
        End Get
        Set(ByVal value As List(Of clEmployeeQualifications))
            For pscan As Integer = 0 To Items.Count - 1
                If Items(pscan).Code = StaffCode Then
                    Items(pscan).EmployeeQualifications = value
                    Exit Property
                End If
            Next
            Dim newEntry As New Entry
            newEntry.Code = StaffCode
            newEntry.EmployeeQualifications = value
            Items.Add(newEntry)
        End Set
    End Property

    ''' <summary>
    ''' Resolution order: a central override on the staff record wins first. Otherwise, when
    ''' GarviDex is loaded and its custom setting says central import supplies a default mobile, a
    ''' blank local number falls back to CentralOverrideMobileValue even though the override flag is
    ''' off. Otherwise the local number is returned, or an empty string for an unknown code.
    ''' </summary>
    Public Property MobileNo(StaffRec As clStaff.Entry) As String
        Get
            If StaffRec.CentralOverrideMobileSet Then
                Return StaffRec.CentralOverrideMobileValue
            End If
            For pscan As Integer = 0 To Items.Count - 1
                If Items(pscan).Code = StaffRec.Code Then
                    If Not _comodFiles.GarviDex Is Nothing Then
                        If _comodFiles.GarviDex.Custom.CentralImportProvidesDefaultMobileNumber Then
                            If Items(pscan).MobileNo = "" Then
                                Return StaffRec.CentralOverrideMobileValue
                            End If
                        End If
                    End If
                    Return Items(pscan).MobileNo
                End If
            Next
            Return ""
        End Get
        Set(ByVal value As String)
            ' Updates the first matching Entry, or appends a new one so the number is kept for a
            ' code not yet in Items.
            For pscan As Integer = 0 To Items.Count - 1
                If Items(pscan).Code = StaffRec.Code Then
                    Items(pscan).MobileNo = value
                    Exit Property
                End If
            Next
            Dim newEntry As New Entry
            newEntry.Code = StaffRec.Code
            newEntry.MobileNo = value
            Items.Add(newEntry)
        End Set
    End Property

    ''' <summary>
    ''' Staff with a central override are matched only on their override value. Their codes are
    ''' collected so that a local mobile stored for them in Items cannot match. The first hit wins,
    ''' so a duplicated number resolves to the earliest such staff in StaffList, then to the
    ''' earliest Entry.
    ''' </summary>
    Public ReadOnly Property StaffCodeFromMobileNo(StaffList As clStaff, MobileNo As String) As String
        Get
            Dim FoundList As New List(Of String)

            For psta = 0 To StaffList.Count - 1
                If StaffList(psta).CentralOverrideMobileSet Then
                    FoundList.Add(StaffList(psta).Code)
                    If StaffList(psta).CentralOverrideMobileValue = MobileNo Then
                        Return StaffList(psta).Code
                    End If
                End If

            Next
            For pscan = 0 To Items.Count - 1
                If Items(pscan).MobileNo = MobileNo Then
                    If Not FoundList.Contains(Items(pscan).Code) Then
                        Return Items(pscan).Code
                    End If
                End If

            Next

            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Follows the same order as MobileNo, using the email override fields and the default-email
    ''' setting instead.
    ''' </summary>
    Public Property Email(StaffRec As clStaff.Entry) As String
        Get
            If StaffRec.CentralOverrideEmailSet Then
                Return StaffRec.CentralOverrideEmailValue
            End If
            For pscan As Integer = 0 To Items.Count - 1
                If Items(pscan).Code = StaffRec.Code Then
                    If Not _comodFiles.GarviDex Is Nothing Then
                        If _comodFiles.GarviDex.Custom.CentralImportProvidesDefaultEmailAddress Then
                            If Items(pscan).Email = "" Then
                                Return StaffRec.CentralOverrideEmailValue
                            End If

                        End If
                    End If
                    Return Items(pscan).Email
                End If

            Next


            Return ""
        End Get
        Set(ByVal value As String)
            ' As with MobileNo, a missing code gets a new Entry holding only the email.
            For pscan As Integer = 0 To Items.Count - 1
                If Items(pscan).Code = StaffRec.Code Then
                    Items(pscan).Email = value
                    Exit Property
                End If
            Next
            Dim newEntry As New Entry
            newEntry.Code = StaffRec.Code
            newEntry.Email = value
            Items.Add(newEntry)
        End Set
    End Property

    Public Property LocIDs(StaffCode As String) As List(Of Integer)
        Get
            For pscan As Integer = 0 To Items.Count - 1
                If Items(pscan).Code = StaffCode Then
                    Return Items(pscan).LocIDs
                End If
            Next
            ' Unknown codes read as an empty list that is not stored.
            Dim gLChkList As New List(Of Integer)


            Return gLChkList
        End Get

        Set(ByVal value As List(Of Integer))
            For pscan As Integer = 0 To Items.Count - 1
                If Items(pscan).Code = StaffCode Then
                    ' Stores the result of Clone rather than the caller's list itself, and does
                    ' the same when appending a new Entry below.
                    Items(pscan).LocIDs = Clone(value)
                    Exit Property
                End If
            Next
            Dim newEntry As New Entry
            newEntry.Code = StaffCode
            newEntry.LocIDs = Clone(value)
            Items.Add(newEntry)
        End Set
    End Property

    ' Repeats DispName of clStaffExt.3.vb (line 7), which is built with this Get joined to its Set.
#If False Then
    Public ReadOnly Property DispName(StaffCode As String) As String
        Get
            For pscan As Integer = 0 To Items.Count - 1
                If Items(pscan).Code = StaffCode Then
                    Return Items(pscan).DispName
                End If
            Next
            Return ""
        End Get
    End Property
#End If
End Class

End Namespace
