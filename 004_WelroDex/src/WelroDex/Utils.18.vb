' Runs a queue of work threads with a cap on how many run at once. Add pairs each object of type T
' with a new, unstarted thread and a Notstarted entry, so ListofObjects, ListOfThreads and
' ThreadStates stay parallel by index. Startthreads then polls in a loop on the calling thread.
' Each pass records which started threads have ended, starts the next Notstarted one when a slot
' is free, and the loop stops once every entry is Finished or Aborted. TotalFinishedThreads reads
' the same state list to report progress.
Imports System.Runtime.CompilerServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Image
Imports System.Security
Imports Microsoft.win32
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Timers
Imports C1.Win.C1FlexGrid
Imports System.Net.Mail

Namespace WelroDex
Partial Public Class Utils

    Partial Public Class clThreadRunner(Of T)

        Public MaxThreads As Integer

        Public ListOfThreads As List(Of System.Threading.Thread)
        Public ListofObjects As List(Of T)

        Public ReadOnly Property TotalThreads As Integer
            Get
                Return ListofObjects.Count
            End Get
        End Property

        ''' <summary>
        ''' Counts entries whose state is Aborted or Finished, since both mean done; with 5 entries,
        ''' 2 Finished and 1 Aborted, it returns 3.
        ''' </summary>
        Public ReadOnly Property TotalFinishedThreads As Integer
            Get
                Dim L As Integer = 0
                For i As Integer = 0 To ThreadStates.Count - 1
                    If ThreadStates(i) = eRunnerstate.Aborted Then
                        L += 1
                        Continue For
                    End If
                    If ThreadStates(i) = eRunnerstate.Finished Then
                        L += 1
                    End If
                Next
                Return L
            End Get
        End Property

        ''' <summary>
        ''' Call before Startthreads. The thread is created but not started, and the three lists
        ''' grow together so that index i means the same job in each.
        ''' </summary>
        Public Sub Add(ByVal RunObject As T, ByVal WhichAddr As ThreadStart)
            ListofObjects.Add(RunObject)
            Dim T1 As New Threading.Thread(WhichAddr)
            ListOfThreads.Add(T1)
            ThreadStates.Add(eRunnerstate.Notstarted)
        End Sub

        Public Sub Add(ByVal ThreadName As String, ByVal RunObject As T, ByVal WhichAddr As ThreadStart)
            ListofObjects.Add(RunObject)
            Dim T1 As New Threading.Thread(WhichAddr)
            T1.Name = ThreadName
            ListOfThreads.Add(T1)
            ThreadStates.Add(eRunnerstate.Notstarted)
        End Sub

        Public Function NextNotStarted() As Integer
            Dim IDX As Integer = -1
            For i As Integer = 0 To ThreadStates.Count - 1
                If ThreadStates(i) = eRunnerstate.Notstarted Then
                    Return i
                End If
            Next
            Return IDX ' still negative to say no more
        End Function

        ' Repeats clThreadRunner.eRunnerstate of Utils.19.vb (line 15), the fuller copy that is built.
#If False Then
        Enum eRunnerstate
            Notstarted
            Started
            Finished
            Aborted
        End Enum
#End If

        Public ThreadStates As List(Of eRunnerstate)
        Public RunnerState As eRunnerstate

        Public Sub Startthreads(ByVal HowManythreads As Integer)
            MaxThreads = HowManythreads

            Dim RunningObjects As New List(Of T)

            Dim AliveThreads As New List(Of Threading.Thread)

            Dim AllFinished As Boolean = False
            Dim NextIndex As Integer = 0

            Do While Not AllFinished
                NextIndex = -1

                ' Walks backwards so that RemoveAt does not shift items not yet visited.
                ' RunningObjects and AliveThreads are kept at matching positions, so one index
                ' removes from both.
                For i As Integer = AliveThreads.Count - 1 To 0 Step -1
                    Dim T1 As Threading.Thread = AliveThreads(i)
                    ' The position in ListOfThreads is also the position in ThreadStates.
                    Dim IDX As Integer = ListOfThreads.IndexOf(T1)
                    If Not T1.IsAlive Then
                        If T1.ThreadState = System.Threading.ThreadState.Aborted Then
                            ThreadStates(IDX) = eRunnerstate.Aborted
                        Else
                            ThreadStates(IDX) = eRunnerstate.Finished
                        End If
                    End If
                    If ThreadStates(IDX) = eRunnerstate.Finished OrElse ThreadStates(IDX) = eRunnerstate.Aborted Then
                        RunningObjects.RemoveAt(i)
                        AliveThreads.RemoveAt(i)
                    End If
                Next

                NextIndex = NextNotStarted()
                ' At most one thread is started per pass. With MaxThreads 2 and two running,
                ' nothing starts until a later pass sees one end and removes it.
                If NextIndex >= 0 And MaxThreads > RunningObjects.Count Then
                    RunningObjects.Add(ListofObjects(NextIndex))
                    AliveThreads.Add(ListOfThreads(NextIndex))
                    ThreadStates(NextIndex) = eRunnerstate.Started
                    ListOfThreads(NextIndex).Start()
                End If

                ' With no entries, nothing breaks the And chain, so an empty runner leaves the
                ' loop after its first pass.
                AllFinished = True
                For i As Integer = 0 To ThreadStates.Count - 1
                    AllFinished = AllFinished And (ThreadStates(i) = eRunnerstate.Finished Or ThreadStates(i) = eRunnerstate.Aborted)
                Next

                ' The loop blocks the calling thread, so DoEvents handles pending window messages
                ' between polls.
                Application.DoEvents()
            Loop

            If AllFinished Then
                RunnerState = eRunnerstate.Finished
            End If
        End Sub
    End Class

End Class
End Namespace
