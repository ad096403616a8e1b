' Sends a staff member's availability change as a REST unavailability command and turns the reply
' into a success flag. The request object is built, serialised to JSON and passed to the request
' helper in that order. The object also rotates its availability days so day i lands at slot (i +
' StartingWeekDayIndex) mod the period.
Imports ObsaTo.Core

Namespace WelroDex.SportalRestAPI
Public Module rest_modSportal_Availability
Public Enum eAvailUpdateAction
    Approved = 0
    Declined = 1
    GetAvailability = 2
End Enum


<Serializable>
Public Class cl_RESTAvailUpdate
    Public Action As eAvailUpdateAction = eAvailUpdateAction.Approved
    Public SiteCode As String = ""
    Public StaffCode As String = ""
    Public SportalRef As String = "SportalRef"
    Public StartingWeekDayIndex As Integer = 0
    Public Whochanged As String = ""
    Public WhenChangedLocal As Date

    Public AVItem As AvailabilityItem
    Public Sub New(Action As eAvailUpdateAction, SiteCode As String, StaffCode As String, SportalRef As String, AvItem As AvailabilityItem, StartingWeekDayIndex As Integer, ByVal WhoChanged As String)
        Me.Action = Action
        Me.SiteCode = SiteCode
        Me.StaffCode = StaffCode
        Me.SportalRef = SportalRef
        Me.AVItem = AvItem
        Me.StartingWeekDayIndex = StartingWeekDayIndex
        Me.Whochanged = WhoChanged
        Me.WhenChangedLocal = Now()
    End Sub

    ''' <summary>
    ''' Weekly example, StartingWeekDayIndex 2: Days(0) goes to slot 2 and Days(5) to (5+2) mod 7 =
    ''' 0. Fortnightly items use mod 14 over all fourteen days. AVItem must be set, and Days must
    ''' hold at least 7 or 14 entries.
    ''' </summary>
    Public Function DaysStartingFromMonday() As List(Of AvailabilityDetail)
        Dim LoadColsFrom As Integer

        '-----112.14
        Dim arr As New List(Of AvailabilityDetail)
        For i As Integer = 0 To 13
            arr.Add(New AvailabilityDetail)
        Next
        '-----

        LoadColsFrom = If(AVItem.IsFN, 13, 6)
        For i As Integer = 0 To LoadColsFrom
            Dim ColIndx As Integer = i + StartingWeekDayIndex
            ColIndx = ColIndx Mod If(AVItem.IsFN, 14, 7)
            arr(ColIndx) = AVItem.Days(i)
        Next

        ' A weekly pattern fills only slots 0-6, so week two repeats week one.
        If AVItem.IsFN = False Then
            'now add the second row - copy it from the first

            For i As Integer = 7 To 13
                arr(i) = arr(i - 7)
            Next
        End If
        Return arr
    End Function


End Class



Public Function UpdateUnavailabilityToSportal(ByVal Action As eAvailUpdateAction, ByVal Sitecode As String, ByVal StaffCode As String,
    ByVal GarviDexStartIndex As Integer, ByVal WhoChanged As String, ByVal AvObject As AvailabilityItem) As Boolean
    Dim ReturnOK As Boolean

    ' The reference field always receives the literal "SportalRef" here.
    Dim SerialResult As String = JSONSerialise(New cl_RESTAvailUpdate(Action, Sitecode, StaffCode, "SportalRef", AvObject, GarviDexStartIndex, WhoChanged))
    Dim RESTResult As Object = RemoteRequests.RequestHelper.ExecuteRestCommand(New restCommand(restCMDType.ActionUnavailability, SerialResult), "", "", 120)
    ' A Boolean reply is used directly; otherwise only the text "OK" means success.
    If TypeOf RESTResult Is Boolean Then
        ReturnOK = CBool(RESTResult)
    ElseIf RESTResult = "OK" Then
        ReturnOK = True
    Else
        ReturnOK = False
    End If

    Return ReturnOK
End Function


End Module
End Namespace
