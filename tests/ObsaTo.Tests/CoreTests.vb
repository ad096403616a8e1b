Imports System.Security.Cryptography
Imports System.Text
Imports ObsaTo

' Jobs of ObsaTo.Core that need no server, then the rules they rest on.
Public Class CoreTests

    Private Shared Function NewRoster() As Core.Roster
        Dim r As New Core.Roster(#3/4/2024#, #3/10/2024#)
        r.Days(#3/5/2024#).Shifts.Add(New Core.Roster.Shift With {.StaffCode = "S1"})
        r.PublishedDepts.Add("Kitchen")
        Return r
    End Function

    <Fact>
    Public Sub Json_RoundTripsARoster()
        Dim back = Core.JSONDeserialise(Of Core.Roster)(Core.JSONSerialise(NewRoster()))

        Assert.Equal(#3/10/2024#, back.EndDate)
        Assert.Equal("S1", back.Days(#3/5/2024#).Shifts(0).StaffCode)
        Assert.Equal("Kitchen", back.PublishedDepts(0))
    End Sub

    <Fact>
    Public Sub Json_WritesAFractionWithAPointUnderADecimalCommaCulture()
        Dim r = NewRoster()
        r.BudgetWages = 1.5
        Dim was = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Assert.Contains("BudgetWages:1.5", Core.JSONSerialise(r))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = was
        End Try
    End Sub

    <Fact>
    Public Sub ConvertToObject_GivesTwoIndependentCopies()
        Dim copy As Core.Roster = Nothing
        Dim orig = Core.ConvertToObject(Of Core.Roster)(Core.JSONSerialise(NewRoster()), copy)

        copy.Days(#3/5/2024#).Shifts(0).StaffCode = "S2"

        Assert.Equal("S1", orig.Days(#3/5/2024#).Shifts(0).StaffCode)
    End Sub

    <Fact>
    Public Sub AuthHeader_SignsVerbSortedHeadersSortedParamsAndPath()
        Dim secret = Convert.ToBase64String(Encoding.UTF8.GetBytes("secret"))
        Dim signed As String = ""

        Dim sig = Core.GetAuthHeader(Core.RequestType.PATCH, "key", secret, New List(Of String) From {"b: 2", "a: 1"},
                                     "/2.1/Rosters?client=C1&x=1", New Core.QueryString("x=1&client=C1"), signed)

        Assert.Equal("PATCH" & vbLf & "a: 1" & vbLf & "b: 2" & vbLf & "client=C1" & vbLf & "x=1" & vbLf & "/2.1/Rosters?client=C1&x=1", signed)
        Using h As New HMACSHA256(Encoding.UTF8.GetBytes("secret"))
            Assert.Equal(Convert.ToBase64String(h.ComputeHash(Encoding.UTF8.GetBytes(signed))), sig)
        End Using
    End Sub

    <Fact>
    Public Sub Query_TakesNameValuePairsAndDropsAnOddLastOne()
        Dim q As New Core.Query("StartDate", "2024-03-04", "Published", "true", "Stray")

        Assert.Equal(2, q.Parameters.Count)
        Assert.Equal("Published", q.Parameters(1).Name)
        Assert.Equal("true", q.Parameters(1).Value)
    End Sub

    <Fact>
    Public Sub QueryString_UnescapesAndKeepsNothingForAValuelessName()
        Dim qs As New Core.QueryString("client=A%20B&flag")

        Assert.Equal("A B", qs.GetValue("CLIENT"))
        Assert.True(qs.Contains("flag"))
        Assert.Null(qs.GetValue("flag"))
    End Sub

    <Fact>
    Public Sub DayLists_IndexTheDayByDateAndTheDateByPosition()
        Dim r As New Core.Roster
        r.Days(#3/5/2024 9:30:00 AM#).Shifts.Add(New Core.Roster.Shift With {.StaffCode = "S1"})
        Dim t As New Core.Timesheet
        t.Days(#3/6/2024 5:00:00 PM#) = New Core.Timesheet.Day
        Dim c As New Core.ClockTimes
        c.Days(#3/7/2024#) = New Core.ClockTimes.Day

        Assert.Equal("S1", r.Days(#3/5/2024#).Shifts(0).StaffCode)
        Assert.Equal(#3/5/2024#, r.Days.Item(0))
        Assert.Equal(#3/6/2024#, t.Days.Item(0))
        Assert.Equal(#3/7/2024#, c.Days.Keys(0))
        Assert.Equal(1, t.Days.Count)
    End Sub

    <Fact>
    Public Sub UnorderedUniqueList_RejectsAnObjectItem()
        Dim l As New Core.APIUnorderedUniqueList(Of Object)

        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() l.Add(New Core.Roster))
        Assert.Contains("must be a basic data type", ex.Message)
        Assert.Equal(0, l.Count)
    End Sub

    <Fact>
    Public Sub IDList_RejectsAnItemThatIsNoListMember()
        Dim l As New Core.APIIDList(Of String)

        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() l.Add("x"))
        Assert.Contains("must inherit APIIDListMember", ex.Message)
    End Sub

    <Fact>
    Public Sub UpdateRoster_SendsNothingWhenTheRosterIsUnchanged()
        Dim c As New Core("key", Convert.ToBase64String(Encoding.UTF8.GetBytes("secret")), 0)
        c.SetRoutingServer(False, "127.0.0.1:9")
        Dim orig = NewRoster(), changed = NewRoster()
        Dim warnings As List(Of String) = Nothing, err As String = ""

        Assert.True(c.UpdateRoster("audit", "C1", #3/4/2024#, orig, changed, New Core.LocalCopyRefresh(False), warnings, err))
        Assert.Null(warnings)
        Assert.Equal("", err)
    End Sub

    <Fact>
    Public Sub PostWithAReservedAuditParameter_Throws()
        Dim c As New Core("key", Convert.ToBase64String(Encoding.UTF8.GetBytes("secret")), 0)
        c.SetRoutingServer(False, "127.0.0.1:9")
        Dim result As String = "", err As String = ""

        Dim ex = Assert.ThrowsAny(Of Exception)(Function() c.SendAPIQuery(Of String)(Core.RequestType.POST, "audit", "C1", "Rosters", result,
                                                                                New Core.Query(Core.AUDIT_DESCRIPTION, "mine"), err))
        Assert.Contains("reserved", ex.Message)
    End Sub

    <Fact>
    Public Sub JsonDeserialise_ThrowsOnBrokenJson()
        Assert.ThrowsAny(Of Exception)(Function() Core.JSONDeserialise(Of Core.Roster)("{""BudgetWages"":"))
    End Sub

    <Fact>
    Public Sub APIClone_KeepsApartTwoSplitClassesOfOneName()
        Dim rosterSplit = Core.APIClone(New Core.Roster.Split With {.Role = "Cook", .Department = "Kitchen"})
        Dim timesheetSplit = Core.APIClone(New Core.Timesheet.Split With {.Role = "Chef", .IsOT = True})

        Assert.Equal("Kitchen", rosterSplit.Department)
        Assert.Equal("Chef", timesheetSplit.Role)
        Assert.True(timesheetSplit.IsOT)
    End Sub

    <Fact>
    Public Sub JsonParser_ReadsANestedArrayFollowedByANewline()
        Dim a = modJSONParser.ConvertToJSONArray("[" & vbLf & "  [1, 2]" & vbLf & "]")

        Assert.Equal(1, a.Count)
        Assert.Equal(2, a(0).ArrayVal.Count)
    End Sub

    <Fact>
    Public Sub Json_KeepsACharacterOutsideTheBasicPlane()
        Dim r = NewRoster()
        Dim code As String = "S" & ChrW(&HD83D) & ChrW(&HDE42)
        r.Days(#3/5/2024#).Shifts(0).StaffCode = code

        Dim back = Core.ConvertToObject(Of Core.Roster)(Core.JSONSerialise(r))

        Assert.Equal(code, back.Days(#3/5/2024#).Shifts(0).StaffCode)
    End Sub

    <Fact>
    Public Sub ClassKeyedDictionary_SurvivesReadAndClone()
        Dim m As New Core.Mappings
        m.StorePrefix(New Core.DBStoreMappingKey With {.SiteCode = "S1", .Location = "Bar"}) = "B"
        m.StorePrefix(New Core.DBStoreMappingKey With {.SiteCode = "S1", .Location = "Deck"}) = "D"

        For Each copy As Core.Mappings In {Core.ConvertToObject(Of Core.Mappings)(Core.JSONSerialise(m)), Core.APIClone(m)}
            Assert.Equal(2, copy.StorePrefix.Count)
            Assert.Equal("Deck", copy.StorePrefix.Keys(1).Location)
            Assert.Equal("D", copy.StorePrefix.Values(1))
        Next
    End Sub

End Class
