Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Xml.Serialization
Imports WelroDex.DramerexRestAPI
Imports WelroDex.DramerexRestAPI.enRestMethod
Imports WelroDex.DramerexRestAPI.JSONSerializers
Imports WelroDex.DramerexRestAPI.restModDramerex

Imports WelroDex.SimpleSalonAPIService.Endpoints
Imports WelroDex.SimpleSalonAPI.CompanyDB
Imports WelroDex.SimpleSalonAPI.BranchDB
Imports WelroDex.SimpleSalonAPI.OperatorDB
Imports WelroDex.SimpleSalonAPI.CalendarDB
Imports JsonHelpers

Namespace WelroDex
Partial Public Class SimpleSalonAPI

    Partial Public Class SimpleSalonOperatorMapping
        Public Items As List(Of SimpleSalonOperatorCodeMap)

        ''' <summary>
        ''' Returns the OperatorId of the first item whose BridaToCode matches, or "" when nothing
        ''' matches or Items is Nothing. CompanyID is not compared.
        ''' </summary>
        Public Function ExtSysId(ByVal BridaToCode As String) As String

            'This method should only be called for sites is NOT multi-company.  For multi-company sites, the other one should be used
            Dim iStart As Integer
            Dim iEnd As Integer

            If Not Me.Items Is Nothing Then
                iEnd = Me.Items.Count - 1
                For iStart = 0 To iEnd
                    If Me.Items(iStart).BridaToCode = BridaToCode Then
                        Return Me.Items(iStart).OperatorId
                    End If
                Next
                Return ""
            Else
                Return ""
            End If

        End Function

        ''' <summary>
        ''' Returns "" when no mapping is found, so callers cannot tell a missing mapping from an
        ''' empty OperatorId.
        ''' </summary>
        Public Function ExtSysId(ByVal CompanyId As String, ByVal BridaToCode As String) As String

            Dim iIndex As Integer
            iIndex = Me.IndexOfBridaToCode(CompanyId, BridaToCode)
            If iIndex >= 0 Then
                Return Me.Items(iIndex).OperatorId
            Else
                Return ""
            End If


        End Function

        ''' <summary>
        ''' Only BridaToCode is compared here; CompanyId plays no part in the match, and the first
        ''' matching item wins.
        ''' </summary>
        Public Function IndexOfBridaToCode(ByVal CompanyId As String, ByVal BridaToCode As String) As Integer

            'Return the Items() index for the mapping for this BridaToCode, if any
            Dim iStart As Integer
            Dim iEnd As Integer

            If Me.Items Is Nothing Then Return -1
            iEnd = Me.Items.Count - 1
            For iStart = 0 To iEnd
                If Me.Items(iStart).BridaToCode = BridaToCode Then
                    Return iStart
                End If
            Next
            Return -1
        End Function

        Public Function IndexOfExtSysId(ByVal CompanyId As String, ByVal ExtSysId As String) As Integer
            'Multi companies
            Dim iEnd As Integer
            Dim iStart As Integer
            Dim Findstr As String

            If Items Is Nothing Then
                Return -1
            Else
                iEnd = Items.Count - 1
                For iStart = 0 To iEnd

                    Findstr = ExtSysId
                    Findstr = CompanyId & "_" & Findstr
                    ' This is a substring test on the combined key. For example, CompanyId "A" and
                    ' ExtSysId "12" give "A_12", which matches an OperatorId of "A_12" and also
                    ' one of "A_123".
                    If Items(iStart).OperatorId.Contains(Findstr) Then
                        Return iStart
                    End If

                Next

                Return -1
            End If
        End Function

        ''' <summary>
        ''' Returns True whether or not a mapping was found, so a missing mapping counts as already
        ''' removed. Only the first match is removed.
        ''' </summary>
        Private Function RemoveExtSysId(ByVal CompanyId As String, ByVal ExtSysId As String) As Boolean

            'Remove the association of the SimpleSalon Operator ID (ExtSysId) with the BridaTo CompanyID + BridaToEventID.
            Dim iIndex As Integer
            Dim bReturn As Boolean

            iIndex = IndexOfExtSysId(CompanyId, ExtSysId)
            If iIndex < 0 Then Return True

            Me.Items.RemoveAt(iIndex)
            bReturn = True

            Return bReturn
        End Function

        ''' <summary>
        ''' Like RemoveExtSysId, this returns True when nothing matches and removes only the first
        ''' match.
        ''' </summary>
        Private Function RemoveBridaToCode(ByVal CompanyId As String, ByVal BridaToCode As String) As Boolean

            'Remove the association of the BridaTo event code (BridaToEventID) with the BridaTo CompanyID + SimpleSalon ExtSysId.  

            Dim iIndex As Integer
            Dim bReturn As Boolean

            iIndex = IndexOfBridaToCode(CompanyId, BridaToCode)
            If iIndex < 0 Then Return True

            Me.Items.RemoveAt(iIndex)
            bReturn = True

            Return bReturn
        End Function

        ''' <summary>
        ''' Only adds when neither code is already mapped. Any conflict leaves Items unchanged and
        ''' returns False.
        ''' </summary>
        Friend Function Add(ByVal CompanyId As String, ByVal BridaToCode As String, ByVal ExtSysID As String, ByRef sError As String) As Boolean

            'Add the mapping
            'Return true if mapping was added

            Dim iIndexBridaToId As Integer
            Dim iIndexExtSysId As Integer
            Dim Item As SimpleSalonOperatorCodeMap

            If Me.Items Is Nothing Then
                Me.Items = New List(Of SimpleSalonOperatorCodeMap)
            End If

            'First look for an existing mapping.
            iIndexBridaToId = Me.IndexOfBridaToCode(CompanyId, BridaToCode)
            iIndexExtSysId = IndexOfExtSysId(CompanyId, ExtSysID)
            sError = ""

            If iIndexBridaToId = -1 AndAlso iIndexExtSysId = -1 Then
                Item = New SimpleSalonOperatorCodeMap
                Item.BridaToCode = BridaToCode
                Item.OperatorId = ExtSysID
                Item.CompanyID = CompanyId
                Me.Items.Add(Item)

                Return True
            ElseIf iIndexBridaToId = -1 AndAlso iIndexExtSysId <> -1 Then
                sError = Global.StringTable.StringTable.GetMessageText(1047306) & Me.Items(iIndexExtSysId).OperatorId
                sError = sError & Global.StringTable.StringTable.GetMessageText(1047370) & Me.Items(iIndexExtSysId).BridaToCode
                sError = sError & Global.StringTable.StringTable.GetMessageText(1047448) & BridaToCode
            ElseIf iIndexBridaToId <> -1 AndAlso iIndexExtSysId = -1 Then
                sError = Global.StringTable.StringTable.GetMessageText(1047502) & Me.Items(iIndexBridaToId).BridaToCode
                sError = sError & Global.StringTable.StringTable.GetMessageText(1047570) & Me.Items(iIndexBridaToId).OperatorId
                sError = sError & Global.StringTable.StringTable.GetMessageText(1047448) & ExtSysID
            ElseIf iIndexBridaToId <> iIndexExtSysId Then
                sError = Global.StringTable.StringTable.GetMessageText(1047502) & Me.Items(iIndexBridaToId).BridaToCode
                sError = sError & Global.StringTable.StringTable.GetMessageText(1047570) & Me.Items(iIndexBridaToId).OperatorId
                sError = sError & Global.StringTable.StringTable.GetMessageText(1047448) & ExtSysID
            End If

            Return False

        End Function

    End Class

    Partial Public Class SimpleSalonSiteInfo
        Public SiteCode As String = "" 'This is the primary key for the site, and will not be duplicated after insert.
        Public SiteName As String = ""
        Public CompanyIDs As New List(Of String) 'List of BridaTo companies for which this site has operators.
        Public UserName As String = "" 'This together with the password are the credentials used to authenticate the user to SimpleSalon.
        Public Password As String = ""
        Public Enabled As Boolean = False
        Public IsMasterSite As Boolean = False
        Public UseMasterSiteAuthentication As Boolean = False
        Public SiteCodeForMasterSite As String = ""
        Public OperatorMappings As SimpleSalonOperatorMapping
        ''' <summary>
        ''' Keyed by roster role type, so each type maps to a single action.
        ''' </summary>
        Public RosterTypeMappings As SortedList(Of String, RoleMappingAction) '//mapping SimpleSalon Roster Role Types to BridaTo Action Codes.
        Public RosterOptions As RosterCreateOptions
        Private _utilities As Utils
        Public LastAuthToken As AuthTokenInfo          'A place to store the most recent auth
        Public InterfaceType As WelroDex.ExternalInterfaces.enExternalInterfaces

        Public Sub New()
            Me.OperatorMappings = New SimpleSalonOperatorMapping
            Me.RosterTypeMappings = New SortedList(Of String, RoleMappingAction)
            Me.RosterOptions = New RosterCreateOptions
            _utilities = New Utils
            Me.LastAuthToken = Nothing
            Me.InterfaceType = ExternalInterfaces.enExternalInterfaces.SimpleSalon
        End Sub

        ''' <summary>
        ''' The site with this code; its settings are read by doRead.
        ''' </summary>
        Public Sub New(ByVal SiteCode As String)
            Me.New()
            Me.SiteCode = SiteCode
        End Sub


        Public Function doRead() As Boolean

            Dim sql As String
            Dim dt As DataTable
            Dim json As String
            Dim obj As SimpleSalonSiteInfo
            Dim objType As Type
            Dim objProp As System.Reflection.PropertyInfo
            Dim objProps As System.Reflection.PropertyInfo()
            Dim objFld As System.Reflection.FieldInfo
            Dim objFlds As System.Reflection.FieldInfo()
            Dim oVal As Object
            Dim iField As Integer
            Dim iProp As Integer

            doRead = False
            obj = Nothing
            ' A row is selected by SiteCode and by the numeric value of InterfaceType. doWrite
            ' stores rows under the same pair.
            sql = Global.StringTable.StringTable.GetMessageText(1047654) & Global.StringTable.StringTable.GetMessageText(63856) & _utilities.Squote(Me.SiteCode)
            sql = sql & Global.StringTable.StringTable.GetMessageText(1048078) & _utilities.Squote(CInt(Me.InterfaceType).ToString())
            dt = SportalRestAPI.restModSportal.Get_SportalTable(sql)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then

                    objType = Me.GetType()
                    objType.GetProperties()
                    objType.GetFields()

                    ' Only the first row is read.
                    json = CStr(dt.Rows(0)("jsonData"))

                    Try

                        ' Me cannot be replaced, so the deserialized copy's values are copied onto
                        ' it, member by member.
                        obj = JsonHelper.FROMJS(Of SimpleSalonSiteInfo)(json)

                        'Get the properties for both the original and the serialized instance
                        objProps = objType.GetProperties
                        For iProp = 0 To objProps.Length - 1
                            objProp = objProps(iProp)
                            oVal = objType.GetProperty(objProp.Name).GetValue(obj, Nothing)
                            objType.GetProperty(objProp.Name).SetValue(Me, oVal, Nothing)
                        Next iProp

                        'Now do any public variables
                        objFlds = objType.GetFields
                        For iField = 0 To objFlds.Length - 1
                            objFld = objFlds(iField)
                            oVal = objType.GetField(objFld.Name).GetValue(obj)
                            objType.GetField(objFld.Name).SetValue(Me, oVal)
                        Next iField

                        doRead = True

                    Catch ex As Exception
                        'Something went wrong converting the json string or copying its values
                        doRead = False
                    End Try

                End If
            End If


        End Function

        Public Function doWrite() As Boolean

            Dim sql As String
            Dim json As String

            ' The method returns True whatever RunDramerexCommand does.
            doWrite = True

            sql = Global.StringTable.StringTable.GetMessageText(1048134) & Global.StringTable.StringTable.GetMessageText(804600) & Global.StringTable.StringTable.GetMessageText(1048288) & Global.StringTable.StringTable.GetMessageText(1048350) & Global.StringTable.StringTable.GetMessageText(1048506) & Global.StringTable.StringTable.GetMessageText(1048584)

            ' The whole instance is serialized, including OperatorMappings, RosterTypeMappings and
            ' the credential fields.
            json = JsonHelper.JS(Me)
            json = _utilities.Squote(json)

            ' Single quotes in SiteCode are doubled before it goes into the SQL text, the same
            ' escaping that Squote applies to the JSON.
            sql = sql.Replace("[SiteCode]", Replace(Me.SiteCode, "'", "''"))
            sql = sql.Replace("[SITEINFOTYPE]", CInt(Me.InterfaceType).ToString())
            sql = Replace(sql, "[JSON]", json)
            RunDramerexCommand(sql)

        End Function


    End Class

End Class

End Namespace
