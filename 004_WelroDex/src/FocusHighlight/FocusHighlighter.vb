' Highlights registered controls while they have focus. Registration stores each control's
' original back color under its window handle text. Enter paints the highlight color, Leave
' restores the stored color, and handle destruction drops the entry.
Namespace FocusHighlight
Module FocusHighlighter
    Private lastAlteredControlsbackgroundColors As New SortedList(Of String, Color)
    Private alterControlsboxBackcolor As Color = CreateHighlightColor()

    Public Sub RegisterControls(ParamArray Items() As Control)
        For Index = 0 To Items.Length - 1
            ' An existing key keeps its first stored color, so registering the same control again
            ' never records the highlight as its original color.
            If Not (lastAlteredControlsbackgroundColors.ContainsKey(Items(Index).Handle.ToString)) Then
                lastAlteredControlsbackgroundColors.Add(Items(Index).Handle.ToString, Items(Index).BackColor)
            End If
            AddHandler Items(Index).Enter, AddressOf OnControlEnter
            AddHandler Items(Index).Leave, AddressOf OnControlLeave
            AddHandler Items(Index).HandleDestroyed, AddressOf OnControlHandleDestroyed
        Next
    End Sub

    Public Sub OnControlEnter(sender As Object, e As EventArgs)
        Try
            ' sender is late-bound, so any object exposing Handle and BackColor works here.
            If lastAlteredControlsbackgroundColors.ContainsKey(sender.Handle.ToString) Then
                sender.BackColor = alterControlsboxBackcolor
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub OnControlLeave(sender As Object, e As EventArgs)
        Try
            If lastAlteredControlsbackgroundColors.ContainsKey(sender.Handle.ToString) Then
                sender.BackColor = lastAlteredControlsbackgroundColors(sender.Handle.ToString)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnControlHandleDestroyed(sender As Object, e As EventArgs)
        ' Once the entry is removed, Enter and Leave no longer change that handle's color.
        lastAlteredControlsbackgroundColors.Remove(DirectCast(sender, Control).Handle.ToString)
    End Sub

    Friend Function CreateHighlightColor() As Color
        Return Color.YellowGreen
    End Function
End Module
End Namespace
