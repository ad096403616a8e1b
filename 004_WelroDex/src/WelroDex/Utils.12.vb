' Shared helpers for a WinForms app built on WinForms and C1 controls: embedding forms in panels
' and closing forms hosted in tab pages, loading, resizing and Base64-encoding images, starting
' external programs and documents, opening SQL Server connections and readers, and walking control
' trees and folders. The methods share no state and need no call order, except that GetReader
' needs an open connection such as the one MakeSqlClientCon returns. Most UI-facing methods catch
' exceptions and either swallow them or show a message instead of throwing.
Imports C1.Win.C1FlexGrid
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ServiceModel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports C1.Win.C1Command
Imports WelroDex.Utils
Imports C1.C1Pdf


Namespace WelroDex
Partial Public Class Utils


    ''' <summary>
    ''' Meant as a close handler for a form hosted in a tab: a plain TabPage host is disposed along
    ''' with the form, while a C1DockingTabPage host first has its container switched to the first
    ''' tab and is then closed. Members are reached through late binding on Object, and every
    ''' exception is swallowed.
    ''' </summary>
    Public Sub CloseTabForm(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            If TypeOf sender Is Form AndAlso TypeOf sender.Parent Is TabPage Then
                sender.Parent.Dispose()
            End If

            If TypeOf sender Is Form AndAlso TypeOf sender.Parent Is C1DockingTabPage Then
                Try
                    ' Its own Try so that a container without SelectedIndex, or with no tab 0,
                    ' does not stop the page from being closed.
                    sender.Parent.Parent.SelectedIndex = 0
                Catch
                End Try
                sender.Parent.Close()
            End If


        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub AddFormToPanel(ByRef WhichPanel As Panel, ByRef FormObject As Form)
        Try

            Dim fOBJ = FormObject
            With fOBJ
                ' TopLevel must be False before the form is given a parent control; WinForms
                ' refuses to add a top-level form to a control.
                .TopLevel = False
                .WindowState = FormWindowState.Normal

                .Dock = DockStyle.Fill

                .Parent = WhichPanel

                .FormBorderStyle = Windows.Forms.FormBorderStyle.None

            End With

            WhichPanel.Controls.Add(FormObject)
            FormObject.Dock = DockStyle.Fill
            FormObject.BringToFront()
            FormObject.Show()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Copies the decoded image into a new Bitmap so the file stream can be closed afterwards; an
    ''' Image made by FromStream needs its stream kept open for its whole life. On any failure the
    ''' exception message is shown over ParentForm and Nothing is returned.
    ''' </summary>
    Public Function GetImage(ByVal ParentForm As Form, ByVal Filename As String) As Image
        Try
            Dim addRes As Stream = File.OpenRead(Filename)
            Try
                Using img As Image = Image.FromStream(addRes)
                    GetImage = New Bitmap(img)
                End Using
            Finally
                If addRes IsNot Nothing Then
                    addRes.Dispose()
                End If
            End Try
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(ParentForm, ex.Message, MsgBoxStyle.OkOnly, Nothing)

            GetImage = Nothing
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' The image saved in the format its extension names (".PNG", ".JPG", ".BMP", ".GIF"; any
    ''' other extension saves PNG), as Base64 text.
    ''' </summary>
    Public Shared Function ConvertImageToBase64String(ByVal SourceImage As Image, ByVal Extension As String) As String
        Dim format As System.Drawing.Imaging.ImageFormat
        ' Nothing counts as empty, and the match ignores case, spaces and a leading dot, so " jpeg
        ' " saves JPEG.
        Select Case If(Extension, "").Trim().ToUpperInvariant()
            Case ".JPG", ".JPEG", "JPG", "JPEG"
                format = System.Drawing.Imaging.ImageFormat.Jpeg
            Case ".BMP", "BMP"
                format = System.Drawing.Imaging.ImageFormat.Bmp
            Case ".GIF", "GIF"
                format = System.Drawing.Imaging.ImageFormat.Gif
            Case Else
                format = System.Drawing.Imaging.ImageFormat.Png
        End Select
        Using buffer As New MemoryStream()
            SourceImage.Save(buffer, format)
            Return Convert.ToBase64String(buffer.ToArray())
        End Using
    End Function

    ''' <summary>
    ''' Opens the file with the program Windows has for its type, such as a saved Excel export.
    ''' </summary>
    Public Sub LaunchDoc(ByVal FileName As String)
        ' UseShellExecute is set explicitly so the file's associated program starts instead of the
        ' file being run as an executable.
        Process.Start(New ProcessStartInfo(FileName) With {.UseShellExecute = True})
    End Sub

    ''' <summary>
    ''' The SHA-256 digest of the text as Base64, e.g. to make a unique scratch file name.
    ''' </summary>
    Public Function CreateHash(ByVal Text As String) As String
        Using hasher As System.Security.Cryptography.SHA256 = System.Security.Cryptography.SHA256.Create()
            ' Nothing is hashed as the empty string; the 32-byte digest always gives 44 Base64
            ' characters.
            Return Convert.ToBase64String(hasher.ComputeHash(System.Text.Encoding.UTF8.GetBytes(If(Text, ""))))
        End Using
    End Function

    ''' <summary>
    ''' The folder for scratch data files, ending in a separator.
    ''' </summary>
    Public ReadOnly Property DATATEMPFOLDER As String
        Get
            Return Path.GetTempPath()
        End Get
    End Property

    ''' <summary>
    ''' Scales to fit inside maxWidth by maxHeight while keeping the aspect ratio, but only when the
    ''' image is larger than the box or IgnoreCurrSize is set (which can also enlarge it); otherwise
    ''' it returns an unscaled copy.
    ''' </summary>
    Public Function GetResizedImage(ByRef oldImage As Bitmap, maxWidth As Integer, maxHeight As Integer, Optional IgnoreCurrSize As Boolean = False) As Bitmap
        If IgnoreCurrSize Or oldImage.Width > maxWidth Or oldImage.Height > maxHeight Then
            Dim ratio As Decimal = CDec(oldImage.Width) / CDec(oldImage.Height)
            Dim wid As Decimal = CDec(maxWidth) / CDec(maxHeight)
            If ratio = wid Then
                Return CType(oldImage.GetThumbnailImage(maxWidth, maxHeight, Nothing, Nothing), Bitmap)
            ElseIf ratio < wid Then
                Dim neww As Integer = CInt(Math.Round(CDec(maxHeight) / CDec(oldImage.Height) * CDec(oldImage.Width)))
                ' Boxes with a side over 150 get a full resample through the Bitmap constructor;
                ' smaller boxes go through GetThumbnailImage.
                If maxWidth > 150 OrElse maxHeight > 150 Then
                    Return New Bitmap(oldImage, neww, maxHeight)
                End If
                Return CType(oldImage.GetThumbnailImage(neww, maxHeight, Nothing, Nothing), Bitmap)
            Else
                ' Image relatively wider: width is pinned. E.g. 400x200 into 100x100 gives newh =
                ' round(100/400*200) = 50, returned as a 100x50 thumbnail.
                Dim newh As Integer = CInt(Math.Round(CDec(maxWidth) / CDec(oldImage.Width) * CDec(oldImage.Height)))
                If maxWidth > 150 OrElse maxHeight > 150 Then
                    Return New Bitmap(oldImage, maxWidth, newh)
                End If
                Return CType(oldImage.GetThumbnailImage(maxWidth, newh, Nothing, Nothing), Bitmap)
            End If
        End If

        Return New Bitmap(oldImage)
    End Function


    Public Sub ShellandWait(ByVal Form As Form, _
        ByVal ProcessPath As String, _
        Optional ByVal Args As String = "", _
        Optional ByVal Wait As Boolean = False, _
        Optional ByVal Ws As ProcessWindowStyle = ProcessWindowStyle.Minimized)

        Try
            Dim p As New Process

            With p.StartInfo
                .FileName = ProcessPath
                .Arguments = Args
                .WindowStyle = Ws

            End With

            p.Start()

            ' With Wait the calling thread, and so the UI, blocks until the program exits; Close
            ' only releases the Process object and leaves the program running.
            If Wait Then
                p.WaitForExit()
            End If

            p.Close()
        Catch ex As Exception
            MsgBoxC1(Form, "Unable to launch '" & ProcessPath, "Error")
        End Try
    End Sub
    Sub OpenDefFile(ByVal fname As String)

        Dim success As Integer
        success = ShellExecute(0, "open", fname, "", "", 1)

    End Sub

    ''' <summary>
    ''' Builds a SQL Server connection string, using Windows authentication when uid is empty and a
    ''' SQL login otherwise, then tries to open it up to two times. Returns the open connection, or
    ''' Nothing with the exception text in ExceptionString after the second failure, so callers must
    ''' check for Nothing.
    ''' </summary>
    Function MakeSqlClientCon(ByVal Svrname As String, ByVal uid As String, ByVal pwd As String, ByVal db As String, Optional ByVal TimeOut As String = "60",
                              Optional ByVal Mars As String = "", Optional ByRef ExceptionString As String = "") As SqlClient.SqlConnection


        Dim tcon As New SqlClient.SqlConnection
        Dim exeName As String
        Dim k As Integer = 0

        Dim connstring As String = ""

        db = Replace(db, "", "")
        db = Replace(db, "", "")

        connstring = "Server=" & Svrname & "; Database=" & db

        If uid = "" Then
            connstring = connstring & ";Integrated Security=True;"
        Else
            connstring = connstring & ";User ID=" & uid & ";Password =" & pwd & ";"
        End If

        TimeOut = CStr(15)
        connstring = connstring & "Persist Security Info=True"
        connstring = connstring & ";Connection Timeout=" & TimeOut & ";"

        ' Tags the connection with the product name, or failing that the executable's file name,
        ' e.g. C:\Apps\Tool.exe gives Tool.exe.
        If Application.ProductName Is Nothing Then
            exeName = Application.ExecutablePath
            exeName = Mid(exeName, InStrRev(exeName, "\") + 1)
            connstring = connstring & "Application Name=" & exeName
        Else
            connstring = connstring & "Application Name=" & Application.ProductName
        End If

        ' Any non-empty Mars value turns on MultipleActiveResultSets, whatever its text.
        If Mars = "" Then
            connstring = connstring & ";"
        Else
            connstring = connstring & ";MultipleActiveResultSets=True;"
        End If

        tcon.ConnectionString = connstring

TryAgain:
        Try
            ' k counts attempts: the first failure jumps back to TryAgain, the second ends the
            ' loop.
            k = k + 1
            tcon.Open()
        Catch ex As Exception
            If k > 1 Then
                ExceptionString = ex.ToString
                Return Nothing
            End If
            'try again
            GoTo TryAgain

        End Try

        Return tcon

    End Function

    ''' <summary>
    ''' Con must already be open; the reader comes back open, and the caller must close it before
    ''' the connection can run another command unless MARS is on.
    ''' </summary>
    Public Function GetReader(ByVal Sql As String, ByVal Con As SqlClient.SqlConnection) As SqlClient.SqlDataReader

        Dim tcmd As New SqlClient.SqlCommand(Sql, Con)


        Return tcmd.ExecuteReader


    End Function

    Function StripSglQuotes(ByVal Item As String) As String

        ' Removes every apostrophe rather than escaping it, e.g. "it's" becomes "its".
        StripSglQuotes = Replace(Item, "'", "")

    End Function

    'Recursively enumerate all controls on form
    Function GetAllControls(ByVal FromCtl As Object) As List(Of Control)
        ' FromCtl itself comes first; a child with children is added by the recursive call, which
        ' lists it first, so each control appears once, parents before their descendants.
        Dim allCtls As New List(Of Control)

        allCtls.Add(FromCtl)
        For Each ctl In FromCtl.Controls
            If ctl.Controls.Count > 0 Then
                allCtls.AddRange(GetAllControls(ctl))
            Else
                allCtls.Add(ctl)
            End If

        Next

        Return allCtls

    End Function


    ''' <summary>
    ''' Lists files under BasePath whose full upper-case path matches the trailing pattern with Like
    ''' or ends with it; a BasePath ending in a backslash means every file. Hidden files and folders
    ''' are skipped, and folders are searched recursively only when Subdirs is set.
    ''' </summary>
    Public Function GetAllfiles(ByVal BasePath As String, Optional ByVal Subdirs As Boolean = True) As List(Of String)
        Dim spath As String = ""

        Dim x As String = StripFilename(BasePath)
        If Right(BasePath, 1) = "\" Then
            spath = "*.*"
        Else
            'they have given us a directory name but not a trailing backslash. There may be more in the path
            'that we should just try to use as a pattern. So we trim down the basepath to just the required directory
            ' and use the rest of the pattern as the spath
            spath = Mid(BasePath, Len(x) + 1, 999)

        End If

        If Right(x, 2) = "\*" Then
            x = Left(x, Len(x) - 1)
        End If

        Dim d As DirectoryInfo = New DirectoryInfo(x)
        Dim i As FileSystemInfo
        Dim AllFiles As New List(Of String)

        For Each i In d.GetFileSystemInfos()
            If i.Name.ToUpper Like "*.*" Then
                Console.WriteLine(i.Name.ToUpper)

            End If


            ' A folder is never added to the list itself, and with Subdirs False non-hidden
            ' folders fall through both branches and are ignored.
            If Subdirs And (i.Attributes And FileAttributes.Directory) = FileAttributes.Directory And Not ((i.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden) Then
                AllFiles.AddRange(GetAllfiles(i.FullName & "\" & spath, Subdirs))
            ElseIf (i.Attributes And FileAttributes.Hidden) <> FileAttributes.Hidden And (i.Attributes And FileAttributes.Directory) <> FileAttributes.Directory Then
                Console.WriteLine(i.FullName)
                ' Compares the full path, so a pattern like *.TXT matches C:\A\B.TXT.
                If i.FullName.ToUpper Like spath.ToUpper Then
                    AllFiles.Add(i.FullName)
                ElseIf i.FullName.ToUpper.EndsWith(spath.ToUpper) Then
                    AllFiles.Add(i.FullName)
                ElseIf spath = "*.*" Then
                    AllFiles.Add(i.FullName)
                End If

            End If
            ' Lets the UI process messages during long scans, so other event handlers can run
            ' while this loop is still in progress.
            Application.DoEvents()
        Next


        Return AllFiles

    End Function


End Class
End Namespace
