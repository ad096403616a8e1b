' Helpers for a Windows Forms app: printing a C1FlexGrid or a ListView, cloning a grid, running a
' query into a DataSet over ODBC, OLE DB or SqlClient, and reading machine, user, OS and path
' details. All the query helpers follow one pattern: build a data adapter on the given SQL, fill a
' table named "TEST", and on any exception show its message over ParentForm and return Nothing.
' When the copy flag is set, they open a second connection from the caller's connection string and
' dispose of it afterwards. PrintC1Grid sets all print parameters before calling PrintGrid, and
' its footer uses NTDomainUserName.
#Region " Imports "

Imports System.Data.SqlClient
Imports System.IO
Imports Renci
Imports C1.Win.C1FlexGrid

#End Region

Namespace WelroDex
Partial Public Class Utils

    ' Repeats the GetUserName declaration of Utils.vb (line 51), the copy that is built.
#If False Then
    Declare Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" _
    (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
#End If

    ''' <summary>
    ''' Sets orientation, page range, margins, header and footer on the grid's PrintParameters, then
    ''' prints. With the defaults (pages 1 to 9999, landscape, preview) it shows a preview dialog of
    ''' the whole grid scaled to one page width.
    ''' </summary>
    Public Sub PrintC1Grid(ByVal c1grid As C1FlexGrid, ByVal title As String, _
                           Optional ByVal LandScape As Boolean = True, _
                           Optional ByVal FromPage As Integer = 1, _
                           Optional ByVal ToPage As Integer = 9999, _
                           Optional ByVal NoPreview As Boolean = False)

        With c1grid.PrintParameters
            If LandScape Then
                .PrintDocument.DefaultPageSettings.Landscape = LandScape
                Dim pw = .PrintDocument.PrinterSettings.DefaultPageSettings.PaperSize.Width
                Dim sz = Textwidth(c1grid, title)
                Dim tw As Integer = sz.Width
                Dim cr = Textwidth(c1grid, "12345678901234567890//1234567890")
                Dim fc As Integer = cr.Width \ 10
                Dim pad As Integer = CInt((pw - tw) / 2) / fc
                .Header = ControlChars.FormFeed & title
            Else
                .Header = Space(5) & title
                .Header = ControlChars.FormFeed & title
            End If

            ' Page margins are in hundredths of an inch, so 50 gives half-inch sides and 100 gives
            ' one-inch top and bottom.
            .PrintDocument.DefaultPageSettings.Landscape = LandScape
            .PrintDocument.PrinterSettings.FromPage = FromPage
            .PrintDocument.PrinterSettings.ToPage = ToPage
            .PrintDocument.DefaultPageSettings.Margins.Left = 50
            .PrintDocument.DefaultPageSettings.Margins.Right = 50
            .PrintDocument.DefaultPageSettings.Margins.Top = 100
            .PrintDocument.DefaultPageSettings.Margins.Bottom = 100
            .Footer = "" & Format(Now, "") & "" & NTDomainUserName()
            .Footer = .Footer & ""
        End With

        With c1grid
            ' Both paths use FitToPageWidth. NoPreview only skips the preview dialog and prints
            ' straight away.
            If NoPreview Then
                .PrintGrid(title, PrintGridFlags.FitToPageWidth)
            Else
                .PrintGrid(title, PrintGridFlags.ShowPreviewDialog Or PrintGridFlags.FitToPageWidth)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Clones a grid by writing it to XML and reading it back into a new grid, so the copy shares
    ''' no objects with the source.
    ''' </summary>
    Public Function CopyFlexGrid(ByVal FromGrid As C1FlexGrid) As C1FlexGrid

        Dim ToGrid As New C1FlexGrid
        ' GetTempFileName creates an empty file with a unique name. WriteXml overwrites it, and
        ' the file is deleted once the new grid has read it.
        Dim TempFile As String = Path.GetTempFileName()

        FromGrid.WriteXml(TempFile)
        ToGrid.ReadXml(TempFile)
        File.Delete(TempFile)
        CopyFlexGrid = ToGrid

    End Function

    ''' <summary>
    ''' Delegates all layout and printing of the ListView to ListViewPrinter, passing the title
    ''' through.
    ''' </summary>
    Public Sub ListviewPrint(ByVal Lv As System.Windows.Forms.ListView, ByVal ReportTitle As String)
        Dim LVPrint As New ListViewPrinting.ListViewPrinter(Lv)
        LVPrint.Print(True, ReportTitle)
    End Sub

    Public Function GetUserName() As String

        Dim User As String
        Dim UserLen As Integer

        ' Allocate 'User' buffer for a null terminated
        ' array of 50 characters
        User = New String(" "c, 50)
        UserLen = 50
        ' With two arguments this call binds to the advapi32 GetUserName declaration, not to this
        ' parameterless function. The API writes the name followed by a null into User and updates
        ' UserLen.
        GetUserName(User, UserLen)
        ' Keeps only the characters before the first null, dropping the terminator and the space
        ' padding after it.
        GetUserName = User.Substring(0, User.IndexOf(ControlChars.NullChar))

    End Function

    ''' <summary>
    ''' Shared, so it can be called without a Utils instance. It always uses the caller's
    ''' connection, which the adapter opens and closes around the fill if it was closed.
    ''' </summary>
    Public Shared Function GetODBCDataSet(ByVal ParentForm As System.Windows.Forms.Form, _
                                      ByVal Sql As String, _
                                      ByVal con As System.Data.Odbc.OdbcConnection) As Object

        Dim da As Odbc.OdbcDataAdapter
        Dim ds As DataSet

        'and open our DataAdapter
        Dim CON_OLE As Odbc.OdbcConnection = con
        da = New Odbc.OdbcDataAdapter(Sql, CON_OLE)
        'fill our data set with the data returned by our Select
        'statement
        ds = New DataSet()
        Try
            ' Results go into a table named "TEST". Callers must check for Nothing, which is what
            ' they get after the error message is shown.
            da.Fill(ds, "TEST")
            Dim dt As DataTable = ds.Tables("TEST")
            GetODBCDataSet = ds
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            GetODBCDataSet = Nothing
        End Try

    End Function

    ''' <summary>
    ''' The CopyCon overload: True runs the query on a fresh connection, so the caller's connection
    ''' is neither used nor changed.
    ''' </summary>
    Public Function GetoleDataSet(ByVal ParentForm As System.Windows.Forms.Form, _
                                      ByVal Sql As String, _
                                      ByVal con As System.Data.OleDb.OleDbConnection, _
                                      ByVal CopyCon As Boolean) As Object

        Dim da As System.Data.OleDb.OleDbDataAdapter
        Dim ds As DataSet
        Dim CON_OLE As OleDb.OleDbConnection

        'and open our DataAdapter
        Select Case CopyCon
            Case True
                CON_OLE = New OleDb.OleDbConnection()
                CON_OLE.ConnectionString = con.ConnectionString
                ' The new connection is opened outside the Try, so a failure to open propagates to
                ' the caller instead of showing the message box.
                CON_OLE.Open()
            Case Else
                CON_OLE = con
        End Select
        da = New OleDb.OleDbDataAdapter(Sql, CON_OLE)

        'fill our data set with the data returned by our Select
        'statement
        ds = New DataSet()
        Try
            da.Fill(ds, "TEST")
            Dim dt As DataTable = ds.Tables("TEST")
            GetoleDataSet = ds
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            GetoleDataSet = Nothing
        Finally
            ' Runs on success and on failure. Only the copied connection is disposed; a connection
            ' the caller owns stays open.
            If CopyCon Then CON_OLE.Dispose()
        End Try

    End Function

    Public Function GetDataSet(ByVal ParentForm As Form, _
                                ByVal Sql As String, _
                                ByVal con As System.Data.SqlClient.SqlConnection, _
                                ByVal copycon As Boolean) As DataSet

        Dim da As System.Data.SqlClient.SqlDataAdapter
        Dim ds As DataSet

        Dim CON_OLE As System.Data.SqlClient.SqlConnection
        If copycon Then
            CON_OLE = New SqlClient.SqlConnection
            CON_OLE.ConnectionString = con.ConnectionString
            CON_OLE.Open()
        Else
            CON_OLE = con
        End If
        da = New SqlClient.SqlDataAdapter(Sql, CON_OLE)
        ' A CommandTimeout of 0 removes the time limit, so long-running queries are never cut off
        ' by a timeout.
        da.SelectCommand.CommandTimeout = 0

        'fill our data set with the data returned by our Select
        'statement
        ds = New DataSet()
        Try
            da.Fill(ds, "TEST")
            Dim dt As DataTable = ds.Tables("TEST")
            GetDataSet = ds
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            GetDataSet = Nothing
        Finally
            If copycon Then CON_OLE.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Same as the CopyCon overload with CopyCon False: the caller's connection is used directly
    ''' and left in the state it was in.
    ''' </summary>
    Public Function GetoleDataSet(ByVal ParentForm As Form, _
                                ByVal Sql As String, _
                                ByVal con As System.Data.OleDb.OleDbConnection) As Object

        Dim da As System.Data.OleDb.OleDbDataAdapter
        Dim ds As DataSet

        'and open our DataAdapter
        Dim CON_OLE As System.Data.OleDb.OleDbConnection
        CON_OLE = con
        da = New OleDb.OleDbDataAdapter(Sql, CON_OLE)

        'fill our data set with the data returned by our Select
        'statement
        ds = New DataSet()
        Try
            da.Fill(ds, "TEST")
            Dim dt As DataTable = ds.Tables("TEST")
            GetoleDataSet = ds
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            GetoleDataSet = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Maps the running platform and version to a short code. For example, Win32NT 5.1 gives "51",
    ''' and Windows 98 (Win32Windows, minor 10) gives "98". NT 6 or later, NT 5 with a minor version
    ''' above 2, and unknown platforms give "".
    ''' </summary>
    Public Function GetOSVersion() As String

        Dim registryKey As String
        registryKey = ""
        Dim OSVersion, OSVersionMinor As Integer

        Select Case Environment.OSVersion.Platform

            Case PlatformID.Win32NT

                OSVersion = Environment.OSVersion.Version.Major

                Select Case OSVersion

                    Case 3
                        registryKey = "3.51" 'NT 3.51

                    Case 4
                        registryKey = "40" ' NT 4

                    Case 5

                        OSVersionMinor = Environment.OSVersion.Version.Minor

                        Select Case OSVersionMinor

                            Case 2
                                registryKey = "52" ' 2003

                            Case 1
                                registryKey = "51" 'XP

                            Case 0
                                registryKey = "50" ' 2000
                        End Select

                    Case Else
                        registryKey = ""
                End Select

            Case PlatformID.Win32Windows

                ' The 9x family is told apart by its minor version, not its major version.
                OSVersion = Environment.OSVersion.Version.Minor

                Select Case OSVersion

                    Case 0
                        registryKey = "95" ' 95

                    Case 10
                        registryKey = "98" ' 98

                    Case 90
                        registryKey = "ME" ' ME

                    Case Else
                        registryKey = ""
                End Select

            Case PlatformID.Win32S

                registryKey = "Win32"

            Case Else

                registryKey = ""

        End Select

        Return registryKey

    End Function

    ''' <summary>
    ''' Returns the local machine's name as the My.Computer namespace reports it.
    ''' </summary>
    Public Function ComputerName() As String

        ComputerName = My.Computer.Name

    End Function

    Public Shared Function NTDomainUserName() As String

        Return Environment.UserDomainName + "\" + Environment.UserName

    End Function

    Public Function GetPath(ByVal Item As String) As String

        ' InStrRev finds the 1-based position of the last backslash, and Left keeps everything up
        ' to and including it. "C:\a\b.txt" gives "C:\a\", and a string with no backslash gives
        ' "".
        GetPath = Left(Item, InStrRev(Item, "\", -1, CompareMethod.Binary))

    End Function

    Public Function GetFilename(ByVal Item As String) As String

        Dim posLastSlash As String

        ' Holds the directory part, including the trailing backslash, not a position, despite its
        ' name.
        posLastSlash = Left(Item, InStrRev(Item, "\"))
        ' Mid starts just after that prefix. "C:\a\b.txt" gives "b.txt", and a string with no
        ' backslash comes back whole.
        GetFilename = Mid(Item, posLastSlash.Length + 1)

    End Function

End Class
End Namespace
