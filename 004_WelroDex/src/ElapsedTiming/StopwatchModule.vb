' Times an operation as a series of named stages and reports them only while a debugger is
' attached. Each Restart closes the current stage into a text summary and a running millisecond
' total, and Dispose closes the last stage, appends the total and shows it once.
Namespace ElapsedTiming
Module StopwatchModule

    Public Class OperationTimer
        Implements IDisposable
        Private Watch As Stopwatch
        Private Msg As String
        Private WatchName As String
        Private Source As Form

        Private Duration As Long
        Private Last As Boolean

        Public Sub New(ByVal Sender As Form, ByVal Text As String)
            Watch = New Stopwatch
            Msg = Text
            Source = Sender
            Watch.Start()
        End Sub

        Public Sub Restart(ByVal Text As String)
            ' Elapsed milliseconds become seconds, so a stage "Load" that ran 1500 ms appends
            ' "Load-1.5", with a space before every entry except the first.
            WatchName &= If(WatchName = "", "", " ") & Msg & "-" & (Watch.ElapsedMilliseconds / 1000.0)
            Msg = Text
            ' The total must be read before Watch.Restart zeroes the count.
            Duration += Watch.ElapsedMilliseconds
            Watch.Restart()
        End Sub

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Last Then
                If disposing Then
                    Watch.Stop()
                    WatchName &= If(WatchName = "", "", " ") & Msg & "-" & (Watch.ElapsedMilliseconds / 1000.0)
                    Duration += Watch.ElapsedMilliseconds
                    WatchName &= " " & "Elapsed" & " from from start to finish = " & Duration / 1000

                    If Diagnostics.Debugger.IsAttached Then
                        ' A form already disposed is not used as the dialog owner; Nothing is
                        ' passed instead.
                        If Source.IsDisposed Then
                            MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, WatchName, MsgBoxStyle.OkOnly, Nothing)
                        Else
                            MessageDialogs.MessageBoxCompat.ShowMessage(Source, WatchName, MsgBoxStyle.OkOnly, Nothing)
                        End If
                    End If
                End If
            End If
            ' Last is set even when disposing is False, so a later Dispose produces no second
            ' report.
            Last = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub
    End Class
End Module
End Namespace
