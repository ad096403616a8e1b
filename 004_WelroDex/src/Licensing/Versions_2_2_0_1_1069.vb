' Reads and writes three settings objects (location options, user settings and a staff list) as
' files under a folder built from the roaming AppData path plus a string-table suffix. Each module
' keeps its own copy of that folder and sends reads and writes through _comodMain.ReadAPIObject
' and WriteAPIObject, giving a freshly constructed object as the fallback. Location options need a
' non-empty session username and use a file name built from it. User settings and the staff list
' fall back to defaults when stored app credentials name a different user, and are written only
' when those credentials exist and match. Skipped writes still report True.
Imports WelroDex

Namespace Licensing

    ''' <summary>
    ''' The Default Options for a Location. If no options are set in the Local options, Then these will be used instead.
    ''' </summary>
    ''' <remarks></remarks>
    Module LocationOptionsFile

        ''' <summary>
        ''' Set once when the module is first used; the session username is read at each call rather
        ''' than here, so each file name is rebuilt every time.
        ''' </summary>
        Dim Folder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & StringTable.StringTable.GetMessageText(5458)

        Function Read(ByVal Form As Form, ByRef outUserSettings As ObsaTo.Core.LocationOptions) As Boolean
            Read = False

            ' With no signed-in user the rename step is skipped, and the read below builds its
            ' file name with an empty username.
            If Not Cloud.Session.modSession.Username = "" Then

                If My.Computer.FileSystem.FileExists(Folder & StringTable.StringTable.GetMessageText(5492)) Then

                    ' The shared file is renamed to a name that includes the username only when
                    ' the per-user file checked here is missing; otherwise it is left in place.
                    If Not My.Computer.FileSystem.FileExists(Folder & StringTable.StringTable.GetMessageText(5520) & Cloud.Session.modSession.Username & StringTable.StringTable.GetMessageText(5540)) Then

                        My.Computer.FileSystem.RenameFile(Folder & StringTable.StringTable.GetMessageText(5492), StringTable.StringTable.GetMessageText(5552) & Cloud.Session.modSession.Username & StringTable.StringTable.GetMessageText(5540))

                    End If

                End If

            End If

            ' Read starts False and is passed into ReadAPIObject along with a new LocationOptions
            ' as the default, so the result comes from that call.
            outUserSettings = _comodMain.ReadAPIObject(Of ObsaTo.Core.LocationOptions)(False, Form, Folder, StringTable.StringTable.GetMessageText(5552) & Cloud.Session.modSession.Username & StringTable.StringTable.GetMessageText(5540), New ObsaTo.Core.LocationOptions, True, False, Read, True, False)

        End Function

        Function Write(ByVal Form As Form, ByVal LocationOptions As ObsaTo.Core.LocationOptions) As Boolean
            ' Without a username nothing is saved and True is returned, so callers treat the
            ' skipped save as success.
            If Not Cloud.Session.modSession.Username = "" Then

                Write = _comodMain.WriteAPIObject(False, Form, Folder, StringTable.StringTable.GetMessageText(5552) & Cloud.Session.modSession.Username & StringTable.StringTable.GetMessageText(5540), LocationOptions, True, False, "", False)

            Else

                Write = True

            End If

        End Function

        Function LocationFileExists() As Boolean

            ' Checks the per-user file first, then falls back to the name without a username, so a
            ' file under either name counts.
            If My.Computer.FileSystem.FileExists(Folder & StringTable.StringTable.GetMessageText(5520) & Cloud.Session.modSession.Username & StringTable.StringTable.GetMessageText(5540)) Then
                Return True
            End If

            LocationFileExists = My.Computer.FileSystem.FileExists(Folder & StringTable.StringTable.GetMessageText(5520))

        End Function

    End Module

End Namespace

Namespace UserSettingsStorage

    Module UserSettingsFile

        Dim Folder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & StringTable.StringTable.GetMessageText(5458)

        Function Read(ByVal Form As Form, ByRef outUserSettings As ObsaTo.Core.UserSettings) As Boolean

            Read = False

            ' Example: credentials for ann with session user bob give a fresh UserSettings and
            ' False without touching disk; with no stored credentials the file is read regardless.
            If Not _comodFiles.AppCredentials Is Nothing Then
                If Not Cloud.Session.modSession.Username = _comodFiles.AppCredentials.Username Then
                    outUserSettings = New ObsaTo.Core.UserSettings
                    Exit Function
                End If
            End If

            outUserSettings = _comodMain.ReadAPIObject(Of ObsaTo.Core.UserSettings)(False, Form, Folder, StringTable.StringTable.GetMessageText(5570), New ObsaTo.Core.UserSettings, True, False, Read, True, False)

        End Function

        Function Write(ByVal Form As Form, ByVal UserSettings As ObsaTo.Core.UserSettings) As Boolean
            ' Saves only when credentials exist and their username equals the session's; every
            ' other case skips the write and returns True.
            If Not _comodFiles.AppCredentials Is Nothing Then
                If Cloud.Session.modSession.Username = _comodFiles.AppCredentials.Username Then
                    Write = _comodMain.WriteAPIObject(False, Form, Folder, StringTable.StringTable.GetMessageText(5570), UserSettings, True, False, "", False)
                    Exit Function
                End If
            End If

            Write = True

        End Function

        Function HasSavedSettings() As Boolean

            ' Tests only whether a file exists under the folder; it ignores the session user and
            ' does not read the contents.
            HasSavedSettings = My.Computer.FileSystem.FileExists(Folder & StringTable.StringTable.GetMessageText(5596))

        End Function

    End Module

End Namespace

Namespace StaffListStorage

    Module StaffListFile

        Dim Folder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & StringTable.StringTable.GetMessageText(5458)

        Function Read(ByVal Form As Form, ByRef outStaff As ObsaTo.Core.StaffList) As Boolean

            Read = False

            ' This is the same user gate as in UserSettingsFile.Read: a mismatch yields an empty
            ' StaffList and False.
            If Not _comodFiles.AppCredentials Is Nothing Then
                If Not Cloud.Session.modSession.Username = _comodFiles.AppCredentials.Username Then
                    outStaff = New ObsaTo.Core.StaffList
                    Exit Function
                End If
            End If

            outStaff = _comodMain.ReadAPIObject(Of ObsaTo.Core.StaffList)(False, Form, Folder, StringTable.StringTable.GetMessageText(5624), New ObsaTo.Core.StaffList, True, False, Read, True, False)

        End Function

        Function Write(ByVal Form As Form, ByVal Staff As ObsaTo.Core.StaffList) As Boolean

            ' As with user settings, missing or mismatched credentials skip saving but still
            ' return True.
            If Not _comodFiles.AppCredentials Is Nothing Then
                If Cloud.Session.modSession.Username = _comodFiles.AppCredentials.Username Then
                    Write = _comodMain.WriteAPIObject(False, Form, Folder, StringTable.StringTable.GetMessageText(5624), Staff, True, False, "", False)
                    Exit Function
                End If
            End If

            Write = True

        End Function

        Function StaffListExists() As Boolean

            ' Tests only whether a file exists, with no user check and no read.
            StaffListExists = My.Computer.FileSystem.FileExists(Folder & StringTable.StringTable.GetMessageText(5646))

        End Function

    End Module

End Namespace
