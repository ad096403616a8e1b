' Holds one organisation's salon-integration settings, loaded from and saved to a database row
' keyed by WL_ORG_NAME. Most settings sit in private fields as JSON strings, and typed properties
' turn them into objects when read and back into JSON when assigned. LoadFromDatabase fills those
' strings and the site and staff mapping objects. UpdateSettings writes the chosen columns back
' and then asks the mapping objects to save themselves. The credentials must be loaded before the
' mappings, because their CompanyId filters the mapping queries.
Imports WelroDex.LorvoNo.SimpleSalonAPI
Imports WelroDex.LorvoNo
Imports ObsaTo
Namespace WelroDex.LorvoNo.BridaToClasses
Partial Public Class _clSQLSSConfig
    Dim U As New Utils
    ''' <summary>
    ''' LoadFromDatabase uses this text as the start of its SELECT statement and adds the WHERE
    ''' clause to it.
    ''' </summary>
    Dim myOrgName As String
    Private _DD_Credentials As String
    Public OrgName As String
    Private _OtherSettings As String
    Private myAutoBreak As String
    Private myAuthToken As String
    Private myRosterRoleMappings As String
    Public SiteMappings As clSimpleSalonSiteMappings
    Public StaffMappings As clSimpleSalonStaffMappings
    Public NewStaffRequiredPayrollemail As String
    ''' <summary>
    ''' Each read deserialises the stored JSON, so changes to the returned object are only kept when
    ''' the whole object is assigned back through the setter.
    ''' </summary>
    Public Property OtherSettings As clOtherSettings
        Get
            ' An empty string is replaced by a serialised default object and kept, so later reads
            ' and UpdateSettings see that default rather than an empty value.
            If Me._OtherSettings = "" Then
                Dim otherSettingsJson As String = JSON_Serialise(New clOtherSettings)
                Me._OtherSettings = otherSettingsJson
            End If
            Return JSON_Deserialise(Of clOtherSettings)(Me._OtherSettings)
        End Get
        Set(ByVal value As clOtherSettings)
            Dim otherSettingsJson As String = JSON_Serialise(value)
            Me._OtherSettings = otherSettingsJson
        End Set
    End Property
    Public Property DomeCredentials As clSimpleSalonCredentials
        Get
            Dim result As clSimpleSalonCredentials
            ' An empty string gives a fresh default object, which is not stored back, unlike the
            ' OtherSettings getter.
            If Me._DD_Credentials = "" Then
                result = New clSimpleSalonCredentials
            Else
                Dim loadedCredentials As clSimpleSalonCredentials = JSON_Deserialise(Of clSimpleSalonCredentials)(Me._DD_Credentials)
                If loadedCredentials.UserId = "" Then Stop
                If loadedCredentials.Password = "" Then Stop
                result = loadedCredentials
            End If
            Return result
        End Get
        Set(value As clSimpleSalonCredentials)
            If value.UserId = "" Then Stop
            If value.Password = "" Then
                Stop
            End If
            Me._DD_Credentials = JSON_Serialise(value)
        End Set
    End Property

    Public Property AutoBreak As clAutoBreak
        Get
            ' Empty means nothing was saved, so a default object is returned on every read.
            If myAutoBreak = "" Then
                Return New clAutoBreak
            Else
                Return JSON_Deserialise(Of clAutoBreak)(myAutoBreak)
            End If
        End Get
        Set(ByVal value As clAutoBreak)
            myAutoBreak = JSON_Serialise(value)
        End Set
    End Property

    Public Property AuthToken As AuthTokenInfo
        Get
            ' Unlike the other settings, an empty value returns Nothing rather than a default
            ' object, so callers must check for Nothing.
            If Me.myAuthToken = "" Then Return Nothing
            Return JSON_Deserialise(Of AuthTokenInfo)(Me.myAuthToken)
        End Get
        Set(ByVal value As AuthTokenInfo)
            Me.myAuthToken = JSON_Serialise(value)
        End Set
    End Property

    Public Property RosterRoleMappings As clSimpleSalonRosterRoleMappings
        Get
            If Me.myRosterRoleMappings = "" Then
                Return New clSimpleSalonRosterRoleMappings
            Else
                Return JSON_Deserialise(Of clSimpleSalonRosterRoleMappings)(Me.myRosterRoleMappings)
            End If
        End Get
        Set(value As clSimpleSalonRosterRoleMappings)
            Me.myRosterRoleMappings = JSON_Serialise(value)
        End Set
    End Property


    ''' <summary>
    ''' Returns an empty mapping set when the query finds no rows or returns Nothing, so callers
    ''' never receive Nothing from here.
    ''' </summary>
    Private Function GetSiteMappings() As clSimpleSalonSiteMappings
        Dim myUtils As New Utils
        Dim result As New clSimpleSalonSiteMappings()
        ' DomeCredentials.CompanyId is read here, so _DD_Credentials must already be filled, or
        ' the default credentials object supplies the company id.
        Dim siteRows As DataTable = modSportal.Get_SportalTable("Select * from WL_SS_SITE_MAPPING where ss_company_id = " & myUtils.Squote(myUtils.EscapeSql(DomeCredentials.CompanyId)))
        If siteRows IsNot Nothing AndAlso siteRows.Rows.Count > 0 Then
            result = New clSimpleSalonSiteMappings(siteRows)
        End If
        Return result
    End Function

    Private Function GetStaffMappings() As clSimpleSalonStaffMappings
        Dim myUtils As New Utils
        Dim result As New clSimpleSalonStaffMappings()
        ' Two commands from the string table run before the staff mapping table is read.
        modSportal.Run_SportalSqlCmd(StringResources2.StringTable.GetMessageText(647346))
        modSportal.Run_SportalSqlCmd(StringResources2.StringTable.GetMessageText(648134))
        Dim staffRows As DataTable = modSportal.Get_SportalTable("Select * from WL_SS_STAFF_MAPPING where ss_company_id = " & myUtils.Squote(myUtils.EscapeSql(DomeCredentials.CompanyId)))
        If staffRows IsNot Nothing AndAlso staffRows.Rows.Count > 0 Then
            result = New clSimpleSalonStaffMappings(staffRows)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Only the first matching row is used. The method returns False, leaving every field
    ''' unchanged, when no row is found.
    ''' </summary>
    Friend Function LoadFromDatabase() As Boolean
        Dim s As String = Me.myOrgName
        If Me.OrgName = "" Then Throw New Exception("Set 'OrgName' before calling 'Load'.")
        Dim c As DataTable = modSportal.Get_SportalTable(s & " WHERE WL_ORG_NAME = " & U.Squote(U.EscapeSql(Me.OrgName)))
        If c IsNot Nothing AndAlso c.Rows.Count > 0 Then
            ' Overwrites the caller's OrgName with the stored value, so the casing may change
            ' after a load.
            Me.OrgName = CStr(c.Rows(0).Item("WL_ORG_NAME"))
            ' Credentials are assigned before the mapping loads below, since both mapping queries
            ' filter on their CompanyId.
            _DD_Credentials = U.DBValue(c.Rows(0).Item("SS_CREDENTIALS"))
            Me.SiteMappings = GetSiteMappings()
            Me.StaffMappings = GetStaffMappings()
            Me.myRosterRoleMappings = U.DBValue(c.Rows(0).Item("ROSTER_ROLE_MAPPINGS"))
            Me.NewStaffRequiredPayrollemail = U.DBValue(c.Rows(0).Item("NEW_STAFF_REQUIRED_PAYROLL_EMAILS"))
            myAuthToken = U.DBValue(c.Rows(0).Item("SS_OAUTH_TOKEN"))
            Me.myAutoBreak = U.DBValue(c.Rows(0).Item("AUTO_BREAK"))
            _OtherSettings = U.DBValue(c.Rows(0).Item("OTHER_SETTINGS"))
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Chooses which columns and mapping tables UpdateSettings writes.
    ''' </summary>
    Public Enum eUpdateWhich
        AllFields
        Credentials
        SiteMappings
        StaffMappings
        RoleMappings
        AuthToken
    End Enum
    ''' <summary>
    ''' Always returns True. A failed command is not turned into False here.
    ''' </summary>
    Friend Function UpdateSettings(ByVal Which As eUpdateWhich) As Boolean
        Dim sql As String = ""
        ' A separate instance checks whether the row exists. If it does not, a command containing
        ' the escaped org name runs first, so the UPDATE has a row to change.
        If Not New _clSQLSSConfig(Me.OrgName).LoadFromDatabase() Then
            modSportal.Run_SportalSqlCmd(StringResources2.StringTable.GetMessageText(649570) & StringResources2.StringTable.GetMessageText(649714) & U.Squote(U.EscapeSql(Me.OrgName)) & StringResources2.StringTable.GetMessageText(16844))
        End If
        sql = StringResources2.StringTable.GetMessageText(649754)
        ' The company id and credentials are written for every choice, so a call made only for the
        ' auth token also rewrites them.
        sql &= StringResources2.StringTable.GetMessageText(649890) & U.Squote(U.EscapeSql(DomeCredentials.CompanyId))
        sql &= ", SS_CREDENTIALS = " & U.Squote(U.EscapeSql(_DD_Credentials))
        Select Case Which
            Case eUpdateWhich.AllFields
                sql &= ", SS_OAUTH_TOKEN = " & U.Squote(U.EscapeSql(Me.myAuthToken))
                sql &= StringResources2.StringTable.GetMessageText(650030) & U.Squote(U.EscapeSql(Me.myAutoBreak))
                sql &= ", ROSTER_ROLE_MAPPINGS = " & U.Squote(U.EscapeSql(Me.myRosterRoleMappings))
                sql &= ", OTHER_SETTINGS = " & U.Squote(U.EscapeSql(_OtherSettings))
            Case eUpdateWhich.Credentials
                sql &= ", SS_CREDENTIALS = " & U.Squote(U.EscapeSql(_DD_Credentials))
            ' SiteMappings and StaffMappings add no columns. Those choices still send the base
            ' statement, and their mapping data is saved by the second Select Case.
            Case eUpdateWhich.SiteMappings
            Case eUpdateWhich.StaffMappings
            Case eUpdateWhich.RoleMappings
                sql &= ", ROSTER_ROLE_MAPPINGS = " & U.Squote(U.EscapeSql(Me.myRosterRoleMappings))
            Case eUpdateWhich.AuthToken
                sql &= ", SS_OAUTH_TOKEN = " & U.Squote(U.EscapeSql(Me.myAuthToken))
        End Select
        sql &= " WHERE WL_ORG_NAME = " & U.Squote(U.EscapeSql(Me.OrgName))
        modSportal.Run_SportalSqlCmd(sql)
        ' For AllFields, both mapping objects must be set, normally by LoadFromDatabase, or the
        ' DoUpdate calls fail on Nothing.
        Select Case Which
            Case eUpdateWhich.AllFields
                SiteMappings.DoUpdate()
                StaffMappings.DoUpdate()
            Case eUpdateWhich.Credentials
            Case eUpdateWhich.SiteMappings
                SiteMappings.DoUpdate()
            Case eUpdateWhich.StaffMappings
                StaffMappings.DoUpdate()
        End Select
        Return True
    End Function

End Class
End Namespace
