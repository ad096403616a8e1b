Namespace WelroDex
Partial Public Class clStaffExt
    ''' <summary>
    ''' Set the DispName for a particular Staff record.
    ''' </summary>
    ''' <param name="StaffCode">Staff code for which to set a DispName.</param>
    Public Property DispName(ByVal StaffCode As String) As String
        Get
            For pscan As Integer = 0 To Items.Count - 1
                If Items(pscan).Code = StaffCode Then
                    Return Items(pscan).DispName
                End If
            Next
            Return ""
        End Get
        Set(ByVal value As String)
            For i As Integer = 0 To Items.Count - 1
                If (Items(i).Code = StaffCode) Then
                    Items(i).DispName = value
                    Return
                End If
            Next
            ' No entry exists for this code yet, so one is created. Its other settings keep the
            ' defaults of a new Entry.
            Dim er As New Entry
            er.Code = StaffCode
            er.DispName = value
            Items.Add(er)
        End Set
    End Property
    ''' <summary>
    ''' Specifies if the staff record given should be excluded from budget.
    ''' </summary>
    Public Property ExcludeFromBudget(ByVal StaffRec As clStaff.Entry, Optional ByVal GetInternalValue As Boolean = False) As Boolean
        Get
            ' The checks run only for a code that has a local entry. A code with no entry reaches
            ' the final Return False, even when a central override is set.
            Dim en As Integer
            For en = 0 To Items.Count - 1
                If (Items(en).Code = StaffRec.Code) Then
                    ' The internal value ignores the permission and hide rules. A central override
                    ' still replaces the local flag here, unlike the StaffListItem overload.
                    If (GetInternalValue = True) Then
                        'get actual value
                        If (StaffRec.CentralOverrideExcludeFromBudgetSet = True) Then Return StaffRec.CentralOverrideExcludeFromBudgetValue
                        Return Items(en).ExcludeFromBudget
                    End If
                    '-----------------------
                    If (StaffRec.CentralOverrideExcludeFromBudgetSet = True) Then
                        ' A central override that is set always decides the exclude flag, so a
                        ' central False hides a local True.
                        If (StaffRec.CentralOverrideExcludeFromBudgetValue = True) Then Return True
                    End If
                    If (StaffRec.CentralOverrideExcludeFromBudgetSet = False) Then
                        If (Items(en).ExcludeFromBudget = True) Then Return True
                    End If
                    ' Default is false, unless rec.hideThisStaff says differently.
                    If (_comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) = True) Then Return False
                    ' This runs only for users without SEE_ADMIN_FINANCIALS. A central hide
                    ' override that is set decides the result outright, and the local hide flag is
                    ' then ignored.
                    If (StaffRec.CentralOverrideHideFromNonAdminUsersSet = True) Then
                        If (StaffRec.CentralOverrideHideFromNonAdminUsersValue = True) Then Return True
                        Return False
                    End If
                    If (Items(en).hideFromNonAdminUsers = True) Then Return True
                    Return False
                End If
            Next
            ' Returns False for a code with no local entry.
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim en As Integer
            For en = 0 To Items.Count - 1
                If (Items(en).Code = StaffRec.Code) Then
                    Items(en).ExcludeFromBudget = value
                    Return
                End If
            Next
            Dim er As New Entry
            er.Code = StaffRec.Code
            er.ExcludeFromBudget = value
            Items.Add(er)
        End Set
    End Property
    ''' <summary>
    ''' Specifies if the staff record given should be excluded from budget.
    ''' </summary>
    Public Property ExcludeFromBudget(ByVal StaffRec As ObsaTo.Core.StaffListItem, Optional ByVal GetInternalValue As Boolean = False) As Boolean
        Get
            Dim en As Integer
            For en = 0 To Items.Count - 1
                If (Items(en).Code = StaffRec.Code) Then
                    ' The internal value here is the local flag only; central overrides are never
                    ' consulted.
                    If (GetInternalValue = True) Then
                        'get actual value
                        Return Items(en).ExcludeFromBudget
                    End If
                    '-----------------------
                    If (StaffRec.CentralOverrides.ExcludeFromBudget = True) Then Return True
                    ' There is no override-set flag in this overload, so a central False does not
                    ' suppress a local True. The result is True if either flag is True.
                    If (Items(en).ExcludeFromBudget = True) Then Return True
                    ' Default is false, unless rec.hideThisStaff says differently.
                    If (_comodFiles.Access.Allowed(enumUserPerm.SEE_ADMIN_FINANCIALS) = True) Then Return False
                    ' Hidden staff are excluded for users without SEE_ADMIN_FINANCIALS if either
                    ' the central or the local hide flag is True.
                    If (StaffRec.CentralOverrides.HideFromNonAdminUsers = True) Then Return True
                    If (Items(en).hideFromNonAdminUsers = True) Then Return True
                    Return False
                End If
            Next
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim en As Integer
            For en = 0 To Items.Count - 1
                If (Items(en).Code = StaffRec.Code) Then
                    Items(en).ExcludeFromBudget = value
                    Return
                End If
            Next
            Dim er As New Entry
            er.Code = StaffRec.Code
            er.ExcludeFromBudget = value
            Items.Add(er)
        End Set
    End Property
    ''' <summary>
    ''' Does this staff member need to have Limit Hours applied in this state?
    ''' </summary>
    ''' <value>Literally the value selected if the primary system setting is unset. If the primary setting is set then the base 'on' depends on the *state of the primary system setting as per the ENABLE_SCHADS_AWARD declaration in APP_LIMITHOURS.*</value>
    Public Property DoLimitHours(ByVal StaffRec As clStaff.Entry) As Boolean
        Get
            Dim en As Integer
            ' A central override that is set wins even when there is no local entry. The setter
            ' below changes only the local value, which stays hidden while the override is set.
            If (StaffRec.CentralOverrideLimitHoursSet = True) Then
                Return StaffRec.CentralOverrideLimitHoursCheckValue
            End If
            For en = 0 To Items.Count - 1
                If (Items(en).Code = StaffRec.Code) Then Return Items(en).DoLimitHours
            Next
            ' Returns False for a code with no local entry.
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim en As Integer
            For en = 0 To Items.Count - 1
                If (Items(en).Code = StaffRec.Code) Then
                    Items(en).DoLimitHours = value
                    Return
                End If
            Next
            Dim er As New Entry
            er.Code = StaffRec.Code
            er.DoLimitHours = value
            Items.Add(er)
        End Set
    End Property
    ''' <summary>
    ''' Retrieve or set the amount of hours this person is to be limited to in the state for this schads profile.
    ''' </summary>
    ''' <value>Hours to limit worked hours to</value>
    Public Property LimitHoursValue(ByVal StaffRec As clStaff.Entry) As Single
        Get
            Dim en As Integer
            ' The central hours replace the local hours whenever the override is set, and the
            ' setter cannot change what is read back.
            If (StaffRec.CentralOverrideLimitHoursSet = True) Then Return StaffRec.CentralOverrideLimitHoursValue
            For en = 0 To Items.Count - 1
                If (Items(en).Code = StaffRec.Code) Then Return Items(en).LimitHoursValue
            Next
            ' Returns 0 for a code with no local entry. Callers cannot tell this apart from a
            ' stored limit of 0.
            Return 0
        End Get
        Set(ByVal value As Single)
            Dim en As Integer
            For en = 0 To Items.Count - 1
                If (Items(en).Code = StaffRec.Code) Then
                    Items(en).LimitHoursValue = value
                    Return
                End If
            Next
            Dim er As New Entry
            er.Code = StaffRec.Code
            er.LimitHoursValue = value
            Items.Add(er)
        End Set
    End Property

    ''' <summary>
    ''' Does this staff member need to have MinHours applied in this state?
    ''' </summary>
    ''' <value>Literally the value selected if the primary system setting is unset. If the primary setting is set then the base 'on' depends on the *state of the primary system setting as per the ENABLE_SCHADS_AWARD declaration in APP_LIMITHOURS.*</value>
    Public Property DoMinHours(ByVal StaffRec As clStaff.Entry) As Boolean
        Get
            Dim en As Integer
            ' Same precedence as DoLimitHours: a central override that is set decides, with or
            ' without a local entry.
            If (StaffRec.CentralOverrideMinHoursSet = True) Then
                Return StaffRec.CentralOverrideMinHoursCheckValue
            End If
            For en = 0 To Items.Count - 1
                If (Items(en).Code = StaffRec.Code) Then Return Items(en).DoMinHours
            Next
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim en As Integer
            For en = 0 To Items.Count - 1
                If (Items(en).Code = StaffRec.Code) Then
                    Items(en).DoMinHours = value
                    Return
                End If
            Next
            Dim er As New Entry
            er.Code = StaffRec.Code
            er.DoMinHours = value
            Items.Add(er)
        End Set
    End Property
    ''' <summary>
    ''' Retrieve or set the amount of hours this person is to be min hours to in the state for this schads profile.
    ''' </summary>
    ''' <value>Hours to min worked hours to</value>
    Public Property MinHoursValue(ByVal StaffRec As clStaff.Entry) As Single
        Get
            Dim en As Integer
            ' The central minimum wins when set. Without an override or a local entry, 0 is
            ' returned.
            If (StaffRec.CentralOverrideMinHoursSet = True) Then Return StaffRec.CentralOverrideMinHoursValue
            For en = 0 To Items.Count - 1
                If (Items(en).Code = StaffRec.Code) Then Return Items(en).MinHoursValue
            Next
            Return 0
        End Get
        Set(ByVal value As Single)
            Dim en As Integer
            For en = 0 To Items.Count - 1
                If (Items(en).Code = StaffRec.Code) Then
                    Items(en).MinHoursValue = value
                    Return
                End If
            Next
            Dim er As New Entry
            er.Code = StaffRec.Code
            er.MinHoursValue = value
            Items.Add(er)
        End Set
    End Property

End Class
End Namespace
