Imports WelroDex.Cloud
Imports WelroDex.Cloud.Session
Imports ObsaTo.Core

Namespace WelroDex
''' <summary>
''' This form handles progress when using SendMesssage
''' </summary>
''' <remarks></remarks>
Public Class frmSendEmail
    ''' <summary>
    ''' # of messages sent
    ''' </summary>
    ''' <remarks></remarks>
    Public retMessagesSent As Integer = 0

    ''' <summary>
    ''' Message to send
    ''' </summary>
    ''' <remarks></remarks>
    Private _senderMessages As New List(Of EmailMessage)

    ''' <summary>
    ''' Initialize form
    ''' </summary>
    ''' <remarks></remarks>
    Sub New(Messages As List(Of EmailMessage))
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        For I As Integer = 0 To Messages.Count - 1
            ' Later changes to the caller's list don't alter this batch.
            _senderMessages.Add(Messages.Item(I))
        Next
    End Sub

    ''' <summary>
    ''' Initialize form for a single message
    ''' </summary>
    Sub New(Message As EmailMessage)
        Me.New(New List(Of EmailMessage) From {Message})
    End Sub

    ''' <summary>
    ''' Form load.  Skins the form.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmSendEmail_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    ''' <summary>
    ''' Sends the messages and closes the form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmSendEmail_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Draws the window before the send runs on this thread.
        Me.Refresh()
        Dim strError As String = ""
        ' Case Else always runs, so this Select is only a block that Exit Select can leave early,
        ' which skips the sent count.
        Select Case 1
            Case Else
                ' On failure strError holds the message to show and retMessagesSent stays 0.
                If EmailUtilsv2_0.modAPIEmailsv2_0.Send(_comodMain.BridaToAPIv2_0, modSession.Username, _senderMessages, strError, 0L) = False Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, strError, MsgBoxStyle.OkOnly, Nothing)
                    Exit Select
                End If
                ' All or nothing: success counts the whole batch.
                retMessagesSent = _senderMessages.Count
        End Select
        Me.Close()
    End Sub

End Class
End Namespace
