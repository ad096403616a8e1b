' Builds per-server, per-user data folder paths under the application data folder. The indexed
' Root joins that base with a server name taken from the host and with the username. Each named
' path appends its matching Relative folder to Root, so the Relative properties give the same
' folder measured from Root rather than as a full path.
Namespace WelroDex
Public Class clPaths
    Sub New()
        ' The base folder is fixed once, at construction, from the roaming application data folder
        ' plus a resource subfolder.
        Me.RootFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & My.Resources.DataDirectory
    End Sub
    Private RootFolder As String
    Default ReadOnly Property Root(ByVal Host As String, ByVal Username As String) As String
        Get
            Dim s As String = My.Resources.Server
            Try
                ' Keeps only the text before the first dot, so a host such as alpha.example.com
                ' yields alpha. A Nothing host throws here and falls back to the resource server
                ' name, as does a host that starts with a dot or is empty.
                s = Host.Split(".")(0)
            Catch ex As Exception
                s = My.Resources.Server
            End Try
            If s = "" Then s = My.Resources.Server

            Return Me.RootFolder & My.Resources.FolderSplitter & s & My.Resources.FolderSplitter & Username
        End Get
    End Property
    ReadOnly Property [Global](ByVal Host As String, ByVal Username As String) As String
        Get
            Return Me.Root(Host, Username) & My.Resources.FolderSplitter & Me.RelativeGlobal
        End Get
    End Property
    ReadOnly Property Import(ByVal Host As String, ByVal Username As String) As String
        Get
            Return Me.Root(Host, Username) & My.Resources.FolderSplitter & Me.RelativeImport
        End Get
    End Property
    ReadOnly Property RelativeImport As String
        Get
            Return My.Resources.FolderImport
        End Get
    End Property
    ReadOnly Property RelativeGlobal As String
        Get
            Return My.Resources.FolderGlobal
        End Get
    End Property
    ReadOnly Property Roster(ByVal Host As String, ByVal Username As String) As String
        Get
            Return Me.Root(Host, Username) & My.Resources.FolderSplitter & Me.RelativeRoster
        End Get
    End Property
    ReadOnly Property RelativeRoster As String
        Get
            Return My.Resources.FolderRoster
        End Get
    End Property
    ReadOnly Property Clock(ByVal Host As String, ByVal Username As String) As String
        Get
            Return Me.Root(Host, Username) & My.Resources.FolderSplitter & Me.RelativeClock
        End Get
    End Property
    ReadOnly Property RelativeClock As String
        Get
            ' The clock folder carries a further subfolder named by App.RosterHelpers.ItemCount,
            ' so this path changes when that count does; ClockRoot gives the folder above it.
            Return My.Resources.FolderClock & My.Resources.FolderSplitter & App.RosterHelpers.ItemCount
        End Get
    End Property
    ReadOnly Property ClockRoot(ByVal Host As String, ByVal Username As String) As String
        Get
            Return Me.Root(Host, Username) & My.Resources.FolderSplitter & Me.RelativeClockRoot
        End Get
    End Property
    ReadOnly Property RelativeClockRoot As String
        Get
            Return My.Resources.FolderClock
        End Get
    End Property
    ReadOnly Property Timesheet(ByVal Host As String, ByVal Username As String) As String
        Get
            Return Me.Root(Host, Username) & My.Resources.FolderSplitter & Me.RelativeTimesheet
        End Get
    End Property
    ReadOnly Property RelativeTimesheet As String
        Get
            Return My.Resources.FolderTS
        End Get
    End Property

End Class
End Namespace
