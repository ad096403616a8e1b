' Shows the given URL in an embedded browser and, once a loaded page's address contains
' "client_code=", stores the text after it in retAuthCode, sets retCancelled False and closes;
' closing any other way leaves retCancelled True and retAuthCode empty.
Imports System.Text.RegularExpressions
Namespace WelroDex
Public Class frmMYOBAuth
    Public retAuthCode As String = ""
    ''' <summary>
    ''' Starts True so any close without a captured code reads as cancelled.
    ''' </summary>
    Public retCancelled As Boolean = True
    Public Sub New(URL As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.webMain.ScriptErrorsSuppressed = True

        Me.webMain.Navigate(URL)

    End Sub

    Private Sub frmMYOBAuth_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim frm As Form = Me
        Helpers2.SkinModule.SkinFormAndFitScreen(frm, True)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' sBegin and sEnd are regex patterns, and the greedy group spans from the first sBegin to the
    ''' last sEnd; no match returns an empty string.
    ''' </summary>
    Private Function GetStringBetween(ByVal sData As String, ByVal sBegin As String, ByVal sEnd As String) As String
        Return Regex.Match(sData, sBegin & "(.+)" & sEnd).Groups(1).Value
    End Function

    Private Sub webMain_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles webMain.DocumentCompleted
        Dim position As Integer = webMain.Url.ToString().IndexOf("client_code=")

        ' DocumentCompleted fires for every page load, so pages without the marker are skipped and
        ' the form stays open.
        If position = -1 Then
            Exit Sub
        End If

        ' For ".../cb?client_code=ab12", this gives "ab12"; any text after the code, other
        ' parameters included, is kept too.
        Me.retAuthCode = webMain.Url.ToString().Substring(position + "client_code=".Length)
        Me.retCancelled = False

        Me.Close()
    End Sub
End Class
End Namespace
