' Issues numbered undo snapshot file names and keeps a cursor through them. CacheLength counts the
' names issued, and CachePosition marks the current one. NewSaveFile appends a new name.
' PrevSaveFile and NextSaveFile move the cursor and return the name at its new position.
Namespace WelroDex
Public Class clsUndoRedo
    Public ResetOnChangeMidUndo As Boolean = False
    Public CacheLength As Integer = 0
    Public CachePosition As Integer = 0
    Public FileNameTemplate As String = "xUndo_*"
    Public Path As String = ""
    Public ClearPath As Boolean = False

    Public Function Reset() As Boolean
        CacheLength = 0
        CachePosition = 0
        Utils.EnsureDir(Path, True)
        If ClearPath Then
            Try
                ' Path is joined directly to the pattern, so it needs a trailing separator; delete
                ' failures are ignored.
                Kill(Path & "*.*")
            Catch etks As Exception

            End Try
        End If
        Return True
    End Function

    Public Function NewSaveFile() As String
        Dim snFile As String

        ' The cursor behind the end means the caller stepped back with undo and is now saving a
        ' change.
        If CacheLength > CachePosition Then
            If ResetOnChangeMidUndo Then
                Dim i1 As Integer
                Dim i2 As Integer
                i1 = CachePosition + 1
                i2 = CacheLength
                For i1 = i1 To i2
                    Try
                        Dim sstr As String
                        sstr = Format(i1, "00000")
                        Kill(Path & Replace(FileNameTemplate, "*", sstr))
                    Catch oEx As Exception

                    End Try
                Next
                ' With length 5 and position 2, files 00003 to 00005 are deleted and the next name
                ' is 00003. Without this flag the next name would be 00006.
                CacheLength = CachePosition
            End If
        End If

        CacheLength += 1
        snFile = Format(CacheLength, "00000")
        CachePosition = CacheLength

        Return Replace(FileNameTemplate, "*", snFile)
    End Function

    Public Function PrevSaveFile() As String
        If CachePosition > 1 Then
            CachePosition -= 1
        Else
            ' On an empty cache, where the position is 0, this still returns the name for 00001.
            CachePosition = 1
        End If
        Return Replace(FileNameTemplate, "*", Format(CachePosition, "00000"))
    End Function

    Public Function NextSaveFile() As String
        If CachePosition < CacheLength Then
            CachePosition += 1
        Else
            ' At the end of the history, the current name is returned again.
            CachePosition = CacheLength
        End If
        Return Replace(FileNameTemplate, "*", Format(CachePosition, "00000"))
    End Function

    Public Sub New(Filename As String, ClearHistoryonChangeMidUndo As Boolean, Optional ClearPath As Boolean = False, Optional Path As String = "")
        ' The number goes before the supplied name; for "a.dat", the first name is
        ' "Undo_00001a.dat".
        FileNameTemplate = "Undo_*" & Filename
        Me.ResetOnChangeMidUndo = ClearHistoryonChangeMidUndo
        Me.ClearPath = ClearPath
        Me.Path = Path
        Reset()
    End Sub
End Class
End Namespace
