' Throttles outgoing API calls and defines the payloads used to request an auth token. The rate
' limiter stores, in a sorted list, how many calls happened at each timestamp. It sums those
' counts over a 5-second window and a 1-minute window, and prunes old entries while doing so.
' Before each call, CheckAndBlock sleeps while either sum is at its cap, then records the call.
' The token request serializes its credentials to JSON, and the response class holds the result
' along with defaults for when it is not filled.
Imports System.Web.Script.Serialization
Imports System.Web
Imports System.Runtime.CompilerServices

Namespace WelroDex
Partial Public Class SimpleSalonAPI

#Region "Rate Limit"
    Public Class clRateLimitChecker
        Public SecondsMax As Integer = 5
        Public MinuteMax As Integer = 60
        ''' <summary>
        ''' Key is a call time and value is the number of calls at that exact time, so calls with
        ''' equal timestamps share one entry.
        ''' </summary>
        Public TimesList As SortedList(Of DateTime, Integer)

        ''' <summary>
        ''' Sums counts of entries within the window ending at thistime, and creates the list lazily
        ''' on first use.
        ''' </summary>
        Function TotalForTime(thistime As DateTime, Interval As DateInterval) As Integer
            Dim sendsoftime As Integer = 0
            ' Entries older than three minutes before thistime fall outside both windows and are
            ' pruned.
            Dim ad As DateTime = thistime.AddMinutes(-3)
            If TimesList IsNot Nothing Then
            Else
                TimesList = New SortedList(Of DateTime, Integer)
            End If
            If Interval = DateInterval.Minute Then
                Dim i As Integer = TimesList.Count - 1
                Dim thist As DateTime = Nothing
                ' Walks from the newest index down, so RemoveAt never shifts an index that has not
                ' yet been visited.
                Do While i >= 0
                    thist = TimesList.Keys(i)
                    If DateDiff(DateInterval.Minute, thist, thistime) <= 1 Then
                        sendsoftime += TimesList(thist)
                    Else
                        If thist < ad Then
                            TimesList.RemoveAt(i)
                        End If
                    End If
                    i -= 1
                Loop
            End If

            If Interval = DateInterval.Second Then
                Dim i2 As Integer = TimesList.Count - 1
                Dim thist2 As DateTime = Nothing
                Do While i2 >= 0
                    thist2 = TimesList.Keys(i2)
                    If DateDiff(DateInterval.Second, thist2, thistime) <= 5 Then
                        sendsoftime += TimesList(thist2)
                    Else
                        If thist2 < ad Then
                            TimesList.RemoveAt(i2)
                        End If
                    End If
                    i2 -= 1
                Loop
            End If
            Return sendsoftime
        End Function

        Default Public ReadOnly Property ReqPer5Second(Fortime As DateTime) As Integer
            Get
                Return TotalForTime(Fortime, DateInterval.Second)
            End Get
        End Property

        Public ReadOnly Property ReqPerMinute(Fortime As DateTime) As Integer
            Get
                Return TotalForTime(Fortime, DateInterval.Minute)
            End Get
        End Property

        Public Function CheckAndBlock() As Boolean
            Dim returnbool As Boolean = False
            Dim nowtime As DateTime = Now
            ' Calling these properties creates TimesList if needed, so the ContainsKey calls in
            ' both branches always have a list.
            If (Me.ReqPerMinute(nowtime) >= MinuteMax) OrElse (Me.ReqPer5Second(nowtime) >= SecondsMax) Then
                Dim keep As DateTime = nowtime
                ' No calls are recorded while waiting. Each pass sleeps one real second and moves
                ' the evaluation time ahead one second, until the oldest counted entries leave the
                ' window. For example, with SecondsMax 5 and five calls already in the window, the
                ' sixth caller waits until keep has moved past the oldest of them.
                Do
                    If Me.ReqPer5Second(keep) >= SecondsMax Then
                        Threading.Thread.Sleep(1000)
                        keep = keep.AddSeconds(1)
                    Else
                        Exit Do
                    End If
                    ' Pumps pending window messages so a forms UI keeps responding during the
                    ' sleep.
                    Application.DoEvents()
                Loop

                keep = nowtime

                Do
                    If Me.ReqPerMinute(keep) >= MinuteMax Then
                        Threading.Thread.Sleep(1000)
                        keep = keep.AddSeconds(1)
                    Else
                        Exit Do
                    End If
                    Application.DoEvents()
                Loop

                ' Now is read again after waiting, so the recorded time is when the call actually
                ' proceeds.
                nowtime = Now
                If Not TimesList.ContainsKey(nowtime) Then
                    TimesList.Add(nowtime, 0)
                End If
                TimesList(nowtime) += 1
                returnbool = True
            Else
                If Not TimesList.ContainsKey(nowtime) Then
                    TimesList.Add(nowtime, 0)
                End If
                TimesList(nowtime) += 1
                returnbool = True
            End If

            ' Both branches set this to True, so callers only learn that the call may go ahead
            ' once any wait has ended.
            Return returnbool

        End Function

    End Class

#End Region

    Public Class AuthTokenInfo

        Public RequestItem As AuthTokenRequest
        Public TokenItem As AuthTokenRes
    End Class

    Public Class AuthTokenRes
        Public success As Boolean
        Public api_url As String
        Public expiry As String
        Public token As String
        Public ssMessage As String

        ''' <summary>
        ''' A response that is never filled reads as unsuccessful and points at the default v1 API
        ''' base address.
        ''' </summary>
        Public Sub New()
            success = False
            api_url = "https://api.simplesalon.com/v1"
            expiry = ""
            token = ""
            ssMessage = ""
        End Sub
    End Class

    <Serializable>
    Partial Public Class AuthTokenRequest

        ''' <summary>
        ''' Defaults to empty strings, so a request built with the parameterless constructor has no
        ''' Nothing fields.
        ''' </summary>
        Public username As String = ""
        Public password As String = ""
        Public company_id As String = ""

        Public Sub New()
        End Sub

        Public Sub New(Username As String, Password As String, CompanyId As String)
            Me.username = Username
            Me.password = Password
            Me.company_id = CompanyId
        End Sub

        Public Function TOJSON() As String
            Dim u As New Utils
            Return JsonHelpers.JsonHelper.JS(Me)
        End Function

    End Class

End Class
End Namespace
