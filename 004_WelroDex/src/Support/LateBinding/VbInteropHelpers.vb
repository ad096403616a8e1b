' Sends requests to a remote API through clsSportalAPI and reads the replies through late-bound
' CallByName calls, with request text assembled from StringTable entries. FetchStaffLink sends a
' site code and staff code, then copies the reply's name=value entries onto a new
' cls_v2_SiteStaffLink. ExecuteGuardedQuery sends query text unless module-level flags in
' modSession and modSportal block server changes. BuildRequestTemplate fills three placeholders in
' a fixed template. Both network methods build their own API object on each call and share only
' those flags. Failures are absorbed: FetchStaffLink returns a fresh link and ExecuteGuardedQuery
' returns False instead of throwing.
Imports WelroDex
Imports WelroDex.Cloud.Session
Imports LLS = WelroDex.clsSportalAPI_Base

Namespace Support.LateBinding
Module VbInteropHelpers

    ''' <summary>
    ''' Gives each caller a new clsSqlConnection; nothing is cached or reused here.
    ''' </summary>
    Public Function CreateSqlConnection() As clsSqlConnection
        Return New clsSqlConnection
    End Function

    ''' <summary>
    ''' Returns a link holding the two arguments plus any fields filled from the reply; on any
    ''' exception it returns a new, unfilled cls_v2_SiteStaffLink rather than Nothing or an error.
    ''' </summary>
    Public Function FetchStaffLink(MainSiteCode As String, StaffCodeForMainSite As String) As cls_v2_SiteStaffLink
        Try
            ' A new API client is built from the server chosen in modSportal on every call, so no
            ' connection is shared between calls.
            Dim api As New clsSportalAPI(modSportal.WhichSportalServer, True, 600000)

            Dim CallString As String = StringTable.StringTable.GetMessageText(114560)
            Dim Separator As String = Chr(254)
            Dim RequestTime As Date = Now

            ' The inputs are stored before the query, so every return path except the catch hands
            ' back at least these two codes.
            Dim NewLink As New cls_v2_SiteStaffLink
            NewLink.LinkedSiteCode = MainSiteCode
            NewLink.StaffCodeForSite = StaffCodeForMainSite

            Dim vSer As String = GenericXmlSerializer.SerializeObject(NewLink)

            ' The request is the base text, a fixed segment, then the site code and staff code
            ' appended as given after their parameter prefixes; no encoding is applied here.
            CallString &= StringTable.StringTable.GetMessageText(114590)
            CallString &= StringTable.StringTable.GetMessageText(114618) & MainSiteCode
            CallString &= StringTable.StringTable.GetMessageText(114654) & StaffCodeForMainSite

            ' The reply may be a string or another object, and the checks below choose a path by
            ' its runtime type.
            Dim LinkedStaffStuff = api.RunAPIQuery(CallString, LLS.eApiCallType.EndPoint, LLS.eReturnAs.XmlString, 2)

            Dim FldName As String
            Dim FldVal As String

            ' VB's And evaluates both operands, and the late-bound check returns an Object that If
            ' converts to Boolean; the reply's entries are parsed into fields only when this
            ' passes.
            If TypeOf LinkedStaffStuff Is String And CallByName(LinkedStaffStuff, StringTable.StringTable.GetMessageText(25228), CallType.Get, StringTable.StringTable.GetMessageText(32762)) Then
                Dim StaffPairs As Object = CallByName(LinkedStaffStuff, StringTable.StringTable.GetMessageText(114694), CallType.Get, StringTable.StringTable.GetMessageText(32762))
                Dim S As Object

                ' The upper bound comes from a late-bound count on the entry collection, so an
                ' empty collection runs no iterations and the link keeps only the two input codes.
                For S = 0 To CallByName(StaffPairs, StringTable.StringTable.GetMessageText(32594), CallType.Get) - 1
                    ' Each entry is split on the first "=", so the name is the text before it and
                    ' the value is everything after it. For example, "Role=Admin=1" gives
                    ' "Role" and "Admin=1". An entry with no "=" is skipped.
                    If Not StaffPairs(S).ToString.Contains("=") Then Continue For
                    FldName = StaffPairs(S).ToString.Split("="c)(0)
                    FldVal = StaffPairs(S).ToString.Split(New Char() {"="c}, 2)(1)

                    ' A field name the link does not know, or a value it rejects, is dropped
                    ' silently so that the remaining entries are still applied.
                    Try
                        NewLink.Field(FldName).Value = FldVal
                    Catch ex As Exception
                    End Try
                Next

                Return NewLink
            End If

            ' A string reply that failed the check above is not parsed, so the link carries only
            ' the input codes.
            If TypeOf LinkedStaffStuff Is String Then Return NewLink

            ' Any other reply is decoded as UTF-8 bytes; if it is not a byte array, GetString
            ' throws and the catch returns an empty link.
            LinkedStaffStuff = System.Text.Encoding.UTF8.GetString(LinkedStaffStuff)

            ' When the success marker is false, the thrown message is discarded by the catch
            ' below, so callers get an empty link and never see the error text.
            If Not CBool(CallByName(LinkedStaffStuff, StringTable.StringTable.GetMessageText(73004), CallType.Get, StringTable.StringTable.GetMessageText(16086))) Then
                Throw New Exception(StringTable.StringTable.GetMessageText(73096) & LinkedStaffStuff.ToString)
            End If

            ' On this path the reply is only checked, not parsed, so the link carries just the two
            ' input codes.
            Return NewLink
        Catch ex As Exception
            Return New cls_v2_SiteStaffLink
        End Try
    End Function

    Public Function ValidateStaffLink(XmlData As cls_v2_SiteStaffLink) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Concatenates fixed string-table segments in this order, some used more than once, then swaps
    ''' three placeholder tokens for the arguments. Replace changes every occurrence and runs in the
    ''' order ThisId, site name, Guid, so if ThisId's text contains the site-name token, that copy
    ''' is also replaced in the second step. A Nothing argument removes its token, because
    ''' String.Replace treats a null new value as empty.
    ''' </summary>
    Public Function BuildRequestTemplate(ThisId As String, SiteNameArg As String, GuidArg As String) As String
        Return (StringTable.StringTable.GetMessageText(114708) &
            StringTable.StringTable.GetMessageText(114846) &
            StringTable.StringTable.GetMessageText(114926) &
            StringTable.StringTable.GetMessageText(114978) &
            StringTable.StringTable.GetMessageText(115318) &
            StringTable.StringTable.GetMessageText(115790) &
            StringTable.StringTable.GetMessageText(115932) &
            StringTable.StringTable.GetMessageText(115996) &
            StringTable.StringTable.GetMessageText(116090) &
            StringTable.StringTable.GetMessageText(116248) &
            StringTable.StringTable.GetMessageText(116464) &
            StringTable.StringTable.GetMessageText(116544) &
            StringTable.StringTable.GetMessageText(116710) &
            StringTable.StringTable.GetMessageText(116944) &
            StringTable.StringTable.GetMessageText(116964) &
            StringTable.StringTable.GetMessageText(117102) &
            StringTable.StringTable.GetMessageText(117222) &
            StringTable.StringTable.GetMessageText(117402) &
            StringTable.StringTable.GetMessageText(117570) &
            StringTable.StringTable.GetMessageText(117740) &
            StringTable.StringTable.GetMessageText(117910) &
            StringTable.StringTable.GetMessageText(117930) &
            StringTable.StringTable.GetMessageText(118194) &
            StringTable.StringTable.GetMessageText(118520) &
            StringTable.StringTable.GetMessageText(118536) &
            StringTable.StringTable.GetMessageText(118584) &
            StringTable.StringTable.GetMessageText(118640) &
            StringTable.StringTable.GetMessageText(118788) &
            StringTable.StringTable.GetMessageText(118814) &
            StringTable.StringTable.GetMessageText(33286) &
            StringTable.StringTable.GetMessageText(118830) &
            StringTable.StringTable.GetMessageText(118896) &
            StringTable.StringTable.GetMessageText(119114) &
            StringTable.StringTable.GetMessageText(119348) &
            StringTable.StringTable.GetMessageText(119520) &
            StringTable.StringTable.GetMessageText(119770) &
            StringTable.StringTable.GetMessageText(119808) &
            StringTable.StringTable.GetMessageText(119878) &
            StringTable.StringTable.GetMessageText(120112) &
            StringTable.StringTable.GetMessageText(120384) &
            StringTable.StringTable.GetMessageText(120630) &
            StringTable.StringTable.GetMessageText(120712) &
            StringTable.StringTable.GetMessageText(120996) &
            StringTable.StringTable.GetMessageText(121014) &
            StringTable.StringTable.GetMessageText(121236) &
            StringTable.StringTable.GetMessageText(121320) &
            StringTable.StringTable.GetMessageText(121490) &
            StringTable.StringTable.GetMessageText(121800) &
            StringTable.StringTable.GetMessageText(122114) &
            StringTable.StringTable.GetMessageText(122136) &
            StringTable.StringTable.GetMessageText(122152) &
            StringTable.StringTable.GetMessageText(122286) &
            StringTable.StringTable.GetMessageText(122570) &
            StringTable.StringTable.GetMessageText(122862) &
            StringTable.StringTable.GetMessageText(122136) &
            StringTable.StringTable.GetMessageText(122886) &
            StringTable.StringTable.GetMessageText(33298) &
            StringTable.StringTable.GetMessageText(33312) &
            StringTable.StringTable.GetMessageText(33274) &
            StringTable.StringTable.GetMessageText(122900) &
            StringTable.StringTable.GetMessageText(122994) &
            StringTable.StringTable.GetMessageText(123196) &
            StringTable.StringTable.GetMessageText(123440) &
            StringTable.StringTable.GetMessageText(123538) &
            StringTable.StringTable.GetMessageText(123554) &
            StringTable.StringTable.GetMessageText(123668) &
            StringTable.StringTable.GetMessageText(118814) &
            StringTable.StringTable.GetMessageText(123688) &
            StringTable.StringTable.GetMessageText(123794) &
            StringTable.StringTable.GetMessageText(124074) &
            StringTable.StringTable.GetMessageText(124218) &
            StringTable.StringTable.GetMessageText(124240) &
            StringTable.StringTable.GetMessageText(124426) &
            StringTable.StringTable.GetMessageText(124456) &
            StringTable.StringTable.GetMessageText(124738) &
            StringTable.StringTable.GetMessageText(124898) &
            StringTable.StringTable.GetMessageText(124426) &
            StringTable.StringTable.GetMessageText(118520) &
            StringTable.StringTable.GetMessageText(120996) &
            StringTable.StringTable.GetMessageText(125132) &
            StringTable.StringTable.GetMessageText(125250) &
            StringTable.StringTable.GetMessageText(125268) &
            StringTable.StringTable.GetMessageText(125292)).Replace(StringTable.StringTable.GetMessageText(125316), ThisId).Replace(StringTable.StringTable.GetMessageText(91464), SiteNameArg).Replace(StringTable.StringTable.GetMessageText(125342), GuidArg)
    End Function

    ''' <summary>
    ''' This returns True without contacting the server when changes are off and not overridden, so
    ''' True does not prove the query ran. Otherwise it returns False when something throws or the
    ''' reply's success marker is false.
    ''' </summary>
    Public Function ExecuteGuardedQuery(QueryText As String) As Boolean
        ' Both flags are read from shared module state on every call, so changing them elsewhere
        ' changes the outcome of the next call.
        If modSession.DisableChangesToDataOnServer And Not modSportal.OverrideDisableChangesToDataOnServer Then
            Return True
        End If

        Dim api As New clsSportalAPI(modSportal.WhichSportalServer, True, 600000)

        ' QueryText is appended last and as given, so its whole content travels as the final
        ' parameter value.
        Dim CallString As String = StringTable.StringTable.GetMessageText(125374)
        Dim Separator As String = Chr(254)
        CallString &= StringTable.StringTable.GetMessageText(125424)
        CallString &= StringTable.StringTable.GetMessageText(86134) & QueryText

        Try
            Dim QueryResult = api.RunAPIQuery(CallString, LLS.eApiCallType.EndPoint, LLS.eReturnAs.XmlString, 2)

            ' A string reply that passes the late-bound check is put through UTF8.GetString before
            ' the marker test; any exception from that conversion returns False through the catch.
            If TypeOf QueryResult Is String And CallByName(QueryResult, StringTable.StringTable.GetMessageText(25228), CallType.Get, StringTable.StringTable.GetMessageText(32762)) Then
                QueryResult = System.Text.Encoding.UTF8.GetString(QueryResult)
            End If

            ' The late-bound result is converted to Boolean implicitly; a value that cannot be
            ' converted throws, and that also ends as False.
            Dim HasMarker As Boolean = CallByName(QueryResult, StringTable.StringTable.GetMessageText(73004), CallType.Get, StringTable.StringTable.GetMessageText(16086))

            Return HasMarker
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
End Namespace
