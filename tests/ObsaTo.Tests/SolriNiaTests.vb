' Checks of the version 1 client SolriNia.Core, imported as V1, that need no server: an XML
' round-trip of a roster, date-keyed days, and two guards that act before any request.
Imports V1 = SolriNia.Core

' Jobs of the v1 client SolriNia.Core that need no server, then the rules they rest on.
Public Class SolriNiaTests

    Private Shared Function NewRoster() As V1.Roster
        Dim r As New V1.Roster(#3/4/2024#)
        r.BudgetWages = 250
        r.Days(#3/5/2024#).Shifts.Add(New V1.Shift With {.StaffCode = "S1"})
        Return r
    End Function

    <Fact>
    Public Sub Xml_RoundTripsARoster()
        ' XMLDeserialise is given the target type, and start date, budget and shift all survive
        ' the trip.
        Dim back As V1.Roster = V1.XMLDeserialise(V1.XMLSerialise(NewRoster()), GetType(V1.Roster))

        Assert.Equal(#3/4/2024#, back.StartDate)
        Assert.Equal(250.0F, back.BudgetWages)
        Assert.Equal("S1", back.Days(#3/5/2024#).Shifts(0).StaffCode)
    End Sub

    <Fact>
    Public Sub DayList_IndexesTheDayByDateWhateverTheTime()
        Dim r = NewRoster()

        ' Any time on 5 March reaches the single day holding the shift.
        Assert.Equal("S1", r.Days(#3/5/2024 6:15:00 PM#).Shifts(0).StaffCode)
        Assert.Equal(1, r.Days.Count)
    End Sub

    <Fact>
    Public Sub UpdateRoster_SendsNothingWhileServerChangesAreOff()
        ' With DoNotChangeDataOnServer set, UpdateRoster returns True and errors stays Nothing.
        Dim c As New V1("", "key", "secret", 0, DoNotChangeDataOnServer:=True)
        Dim errors As List(Of String) = Nothing, warnings As List(Of String) = Nothing

        Assert.True(c.UpdateRoster(#3/4/2024#, NewRoster(), NewRoster(), errors, warnings))
        Assert.Null(errors)
    End Sub

    <Fact>
    Public Sub Request_WithoutAServer_Throws()
        Dim c As New V1("", "key", "secret", 0)
        Dim result As V1.RosterList = Nothing, err As String = ""

        ' With no server set, the request throws instead of filling err.
        Dim ex = Assert.ThrowsAny(Of Exception)(Function() c.GetRosters(result, err))
        Assert.Contains("API server must be set", ex.Message)
    End Sub

End Class
