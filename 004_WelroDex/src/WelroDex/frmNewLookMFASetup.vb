' Sets up authenticator-app MFA for an account: when the form is shown it draws 20 random bytes,
' base32-encodes them into a secret and shows that secret as a QR code. The user then types the
' six-digit code into six one-character boxes, whose text and key handlers move focus forward and
' back. Once all six boxes hold digits, the code is checked against the secret by Totp. A valid
' code registers the email, password and secret through SetMFAKey, optionally stores the returned
' token, and clears retCancelled before closing.
Imports System.Security.Cryptography

Namespace WelroDex
Public Class frmNewLookMFASetup

    ''' <summary>
    ''' Only a successful SetMFAKey call sets this False, so closing the form any other way leaves
    ''' it True.
    ''' </summary>
    Public retCancelled As Boolean = True 'Returned to calling form on Cancel

    ''' <summary>
    ''' Empty until the Shown handler fills it; typed codes are validated against it and it is the
    ''' value sent to the API.
    ''' </summary>
    Dim sSecret As String = ""
    Dim sEmail As String
    Dim sPassword As String

    Public Sub New(ByVal Email As String, ByVal Password As String)
        InitializeComponent()

        sEmail = Email
        sPassword = Password

        ' Only when the global flag is set is the remember-me checkbox text replaced.
        If Not gbAllowMax24HoursMFAToken Then
            'Do what we did before
        Else
            nckRememberMe.Text = "[nckRememberMe 24 hour text]"
        End If
    End Sub

    Private Sub frmNewLookMFASetup_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim rng As RandomNumberGenerator

        rng = New RNGCryptoServiceProvider()

        Try
            Dim Base32Alphabet As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ234567"

            ' HashSize is 160 bits, so the upper bound is 160 / 8 - 1 = 19, giving 20 random
            ' bytes.
            Dim buffer As Byte() = New Byte(CInt(New HMACSHA1().HashSize / 8 - 1)) {}

            rng.GetBytes(buffer)

            Dim output As New System.Text.StringBuilder()

            Dim encoded As String = ""

            ' Each byte becomes eight bit characters, e.g. 5 gives "00000101", so 20 bytes give a
            ' 160-character string.
            For iCount As Integer = 0 To buffer.Length - 1
                encoded += Convert.ToString(buffer(iCount), 2).PadLeft(8, "0"c)
            Next

            ' If the length of encoded is not divisible by 5, fix that by adding
            ' some extra zeroes at the end. 
            Dim offset As Integer = 0

            While offset < encoded.Length
                Dim input As String = encoded.Substring(offset)

                ' 160 bits split into exactly 32 groups of 5, so the last group is already 5 long
                ' and padding only matters for other lengths.
                If input.Length <= 5 Then

                    'The last bit
                    input = input.PadRight(5, "0"c)
                Else
                    input = encoded.Substring(offset, 5)
                End If

                ' Each 5-bit group indexes the 32-character alphabet, e.g. "10110" = 22 gives 'W',
                ' so the secret is 32 characters.
                output.Append(Base32Alphabet(BinaryToDecimal(input)))

                offset += 5
            End While

            sSecret = output.ToString()
        Finally
            If rng IsNot Nothing Then
                rng.Dispose()
            End If
        End Try

        ' The code holds an otpauth:// key URI (QRCoder's one-time-password payload) for the secret.
        Dim otpPayload As New Global.QRCoder.PayloadGenerator.OneTimePassword() With {.Label = "Generating secret...", .Secret = sSecret, .Issuer = "Generating secret..."}
        Dim qrGenerator As New Global.QRCoder.QRCode(New Global.QRCoder.QRCodeGenerator().CreateQrCode(otpPayload.ToString(), Global.QRCoder.QRCodeGenerator.ECCLevel.Q))

        ' Draws 20 pixels per module, black on white, with the icon at 25 percent of the image and
        ' a 6-pixel border around it; error correction level Q keeps the code readable under the
        ' icon.
        picQR.Image = qrGenerator.GetGraphic(20, Color.Black, Color.White, AppResources.ImageResources.Icon48x48, 25, 6, True)

        ntbMFA_1.Focus()
    End Sub

    ''' <summary>
    ''' Reads the string as binary, most significant bit first, and adds 2^eval for each '1' eval
    ''' places from the right end, so "00101" gives 4 + 1 = 5; any other character counts as 0.
    ''' </summary>
    Private Function BinaryToDecimal(a As String) As Integer
        Dim Result As Integer = 0

        Dim offset As Integer = a.Length - 1

        Dim eval As Integer = 0
        While eval <= offset
            If a(a.Length - 1 - eval) = "1"c Then
                Result += CInt(System.Math.Pow(2, eval))
            End If

            eval += 1
        End While

        Return Result
    End Function

    ''' <summary>
    ''' Runs on every text change in the six boxes. It keeps one digit per box, advances focus, and
    ''' validates once all six boxes are filled.
    ''' </summary>
    Private Sub SendToNext(ByRef tb As NewTextBox)
        Dim iCurInt As Integer
        Dim sChar As String
        Dim sCode As String
        Dim sMessage As String
        Dim oToken As MFAToken
        Dim bSuccess As Boolean

        'Current Int
        iCurInt = CInt(tb.Name.Substring(7))

        sChar = tb.Text

        If sChar.Length > 1 Then
            sChar = sChar.Substring(0, 1)
        End If

        ' Clearing a box fires TextChanged again with empty text, and this return makes that
        ' second call do nothing.
        If sChar.Length = 0 Then
            Return
        End If

        Select Case sChar
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                sCode = ntbMFA_1.Text & ntbMFA_2.Text & ntbMFA_3.Text & ntbMFA_4.Text & ntbMFA_5.Text & ntbMFA_6.Text

                If sCode.Length = 6 Then
                    If (New Totp(sSecret)).Validate(sCode) Then
                        sMessage = ""
                        oToken = New MFAToken()
                        bSuccess = True

                        Using wo As New AppSettings.ControlHelpers.WaitingOverlay(Me)
                            ' Using disposes the overlay even if the API call throws.
                            bSuccess = SecurityUtilsv2_0.modAPISecurityv2_0.SetMFAKey(BridaToAPIv2_0, sEmail, sPassword, sSecret, nckRememberMe.Checked, oToken.Token, oToken.UTCExpiry, sMessage)
                        End Using

                        If bSuccess Then
                            If nckRememberMe.Checked Then
                                ' Settings are read before the token is stored under the email and
                                ' written afterwards, so the saved settings include the new
                                ' credential.
                                ReadLocationSettings()
                                _comodFiles.AppCredentials(sEmail) = oToken
                                WriteLocationSettings()
                            End If

                            retCancelled = False
                            Me.Close()
                        Else
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, sMessage, MsgBoxStyle.OkOnly, Nothing)
                        End If
                    Else
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, "[Invalid code message]", MsgBoxStyle.OkOnly, Nothing)

                        ntbMFA_1.Text = ""
                        ntbMFA_2.Text = ""
                        ntbMFA_3.Text = ""
                        ntbMFA_4.Text = ""
                        ntbMFA_5.Text = ""
                        ntbMFA_6.Text = ""

                        ntbMFA_1.Focus()
                    End If
                Else
                    ' Focus wraps from box 6 to box 1, e.g. when box 6 is filled while an earlier
                    ' box is still empty.
                    If iCurInt = 6 Then
                        ntbMFA_1.Focus()
                    Else
                        Me.Controls("ntbMFA_" & (iCurInt + 1)).Focus()
                    End If

                    ' Cuts a multi-character box down to its first digit; this raises TextChanged
                    ' again, which repeats these steps with one digit.
                    tb.Text = sChar
                End If
            Case Else
                tb.Text = ""
        End Select
    End Sub

    Private Sub Control_TextChanged(sender As Object, e As EventArgs) Handles ntbMFA_1.TextChanged, _
        ntbMFA_2.TextChanged, ntbMFA_3.TextChanged, ntbMFA_4.TextChanged, ntbMFA_5.TextChanged, _
        ntbMFA_6.TextChanged
        Dim tb As NewTextBox

        tb = CType(sender, NewTextBox)

        SendToNext(tb)
    End Sub

    ''' <summary>
    ''' The box number is parsed from the name after the seven-character prefix, so the boxes must
    ''' stay named ntbMFA_1 to ntbMFA_6.
    ''' </summary>
    Private Function SendBack(ByVal tb As NewTextBox, ByVal KeyCode As Keys) As Boolean
        'Returns true when handled
        Dim iTextboxNumber As Integer
        Dim iCurInt As Integer
        Dim iReplaceInt As Integer

        ' Control_GotFocus selects all text, and an empty box matches too; in box 1 this branch
        ' returns False, so the key is handled normally.
        If KeyCode = Keys.Back AndAlso tb.SelectedText = tb.Text Then
            'Current Int
            iCurInt = CInt(tb.Name.Substring(7))

            If iCurInt > 1 Then
                If tb.Text <> "" Then
                    tb.Text = ""
                Else
                    ' Backspace in an empty box clears the previous box instead.
                    Me.Controls("ntbMFA_" & (iCurInt - 1)).Text = ""
                End If

                Me.Controls("ntbMFA_" & (iCurInt - 1)).Focus()

                Return True
            End If
        ElseIf (KeyCode = Keys.Back Or KeyCode = Keys.Left) AndAlso tb.SelectionStart = 0 AndAlso tb.SelectedText = "" Then
            'Step back
            iTextboxNumber = CInt(tb.Name.Substring(7))

            ' Box 1 has no previous box, so the key falls through unhandled.
            If iTextboxNumber > 1 Then
                Me.Controls("ntbMFA_" & (iTextboxNumber - 1)).Focus()

                Return True
            End If
        ElseIf KeyCode = Keys.Right AndAlso tb.SelectionStart = tb.Text.Length Then
            iReplaceInt = CInt(tb.Name.Substring(7))

            ' Box 6 has no next box, so Right keeps its normal caret behaviour there.
            If iReplaceInt < 6 Then
                Me.Controls("ntbMFA_" & (iReplaceInt + 1)).Focus()

                Return True
            End If
        End If

        Return False
    End Function

    Private Sub Control_KeyDown(sender As Object, e As KeyEventArgs) Handles ntbMFA_1.KeyDown, _
        ntbMFA_2.KeyDown, ntbMFA_3.KeyDown, ntbMFA_4.KeyDown, ntbMFA_5.KeyDown, _
        ntbMFA_6.KeyDown
        Dim tb As NewTextBox

        tb = CType(sender, NewTextBox)

        If SendBack(tb, e.KeyCode) Then
            ' Keeps the key from also editing the box that just received focus.
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub Control_GotFocus(sender As Object, e As EventArgs) Handles ntbMFA_1.GotFocus, _
        ntbMFA_2.GotFocus, ntbMFA_3.GotFocus, ntbMFA_4.GotFocus, ntbMFA_5.GotFocus, _
        ntbMFA_6.GotFocus
        ' With all text selected, a typed digit replaces the old one, so each box keeps a single
        ' digit.
        CType(sender, TextBox).SelectAll()
    End Sub

    Private Sub nbtCancel_Click(sender As Object, e As EventArgs) Handles nbtCancel.Click
        Me.Close()
    End Sub

End Class
End Namespace
