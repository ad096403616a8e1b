Option Strict Off
Option Explicit On
Imports System.Security.Cryptography

Namespace WelroDex
Partial Module modSubmitted

    Partial Private Class LabelCount

        Sub New(ByVal labelText As String, ByVal countValue As Integer)
            Label = labelText
            Count = countValue
        End Sub
    End Class

    Private Class PayTotals
        ''' <summary>
        ''' Upper bound 13 gives 14 elements; each (1) array below holds 2.
        ''' </summary>
        Public ShiftCounts(13) As Integer

        Public StartIndices(1) As Integer
        Public Total As Integer = 0

        Public Weights(1) As Integer
        Public Seed As Integer = 0

        Public Bounds(1) As Integer
        Public Mode As Integer = 0

        Public Rates(1) As Single
        Public Ratio As Single = 0

        Public Scores(1) As Single
        Public Offset As Single = 0
    End Class


    Private Class PeriodGroup

        Public Members As List(Of String)

        Public Note As String = ""

        Public Period As EightFourTwoWeekBaseTS
    End Class

    Private Class LabelledSeries

        Public Title As String
        Public Values() As Single
    End Class

    Private Class DayAllocation

        Sub New(ByVal ground As Integer, ByVal colName As String, ByVal colAftMinsName As String, ByVal GivesSumCol As Boolean, _
                    ByVal AftAsMins As Boolean, ByVal ColFilledWithSpaces As Boolean)
            ' Parameters map by position, not by name: ground to AftMins, GivesSumCol to
            ' UseCritTime, AftAsMins to IsEnabled, ColFilledWithSpaces to IsHidden.
            AftMins = ground
            Col = colName
            ColAftMins = colAftMinsName

            UseCritTime = GivesSumCol
            IsEnabled = AftAsMins
            IsHidden = ColFilledWithSpaces


            CritIndex = -1
            ColAftIndex = -1

            AftIndex = -1
        End Sub

        ''' <summary>
        ''' The standard day: the group-level allocation (as the six-value constructor), with the
        ''' critical time of the standard day ad.
        ''' </summary>
        Sub New(ByVal ad As clGroups.clAllocDay, ByVal ground As Integer, ByVal colName As String, ByVal colAftMinsName As String, ByVal GivesSumCol As Boolean, _
                    ByVal AftAsMins As Boolean, ByVal ColFilledWithSpaces As Boolean)
            Me.New(ground, colName, colAftMinsName, GivesSumCol, AftAsMins, ColFilledWithSpaces)
            CritTime = ad.CritTime
            If ad.UseCritTime Then ColAftCritTime = ad.ColAftCritTime
        End Sub

        Sub New(ByVal ad As clGroups.clAllocDay)
            UseCritTime = True
            IsEnabled = False
            IsHidden = False

            CritIndex = -1
            ColAftIndex = -1

            AftIndex = -1
            AftMins = ad.AftMins
            CritTime = ad.CritTime
            Col = ad.Col
            ColAftMins = ad.ColAftMins
            ' ColAftCritTime stays Nothing when ad.UseCritTime is False.
            If (ad.UseCritTime) Then
                ColAftCritTime = ad.ColAftCritTime
            End If

            ' Overrides the True set at the start, so this constructor always ends with
            ' UseCritTime and IsEnabled False.
            UseCritTime = False
            IsEnabled = False

        End Sub
        Public AftMins As Integer
        Public CritTime As clTime
        Public Col As String
        Public ColAftMins As String
        Public UseCritTime As Boolean
        Public IsEnabled As Boolean
        Public IsHidden As Boolean
        Public CritIndex As Integer
        Public ColAftIndex As Integer
        Public ColAftCritTime As String
        Public AftIndex As Integer

    End Class

End Module

Public NotInheritable Class Totp

    Private secretKey() As Byte

    Private Shared ReadOnly UnixEpoch As New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)

    ''' <summary>
    ''' The secret is the base-32 text the authenticator app was given.
    ''' </summary>
    Public Sub New(ByVal Secret As String)
        secretKey = Base32Decode(Secret)
    End Sub

    ''' <summary>
    ''' Validates the passed code against the secret provided when creating the Totp object.
    '''
    ''' There is a 60 second clock window where the current, previous, and next OTP
    ''' should be considered valid. This should account for some miss-sync in the
    ''' client clock
    ''' </summary>
    ''' <param name="AuthenticationCode"></param>
    ''' <returns></returns>
    Public Function Validate(AuthenticationCode As String) As Boolean

        Dim utcNow As DateTime
        Dim otp As String

        ' Get current time, use to generate OTP
        Dim localNow As DateTime = Now

        Dim OK As Boolean

        ' Must be UTC here because ToUnixSeconds subtracts a UTC epoch without looking at
        ' DateTime.Kind.
        utcNow = localNow.ToUniversalTime()

        ' Generate the OTP for the current time
        otp = GenerateCode(utcNow)

        ' Does it match...
        If AuthenticationCode = otp Then

            ' ...success
            OK = True
            Return OK
        End If

        ' Try next 30 seconds also
        otp = GenerateCode(utcNow.AddSeconds(30))

        If AuthenticationCode = otp Then
            OK = True
            Return OK
        End If

        ' Try last 30 seconds.
        otp = GenerateCode(utcNow.AddSeconds(-30))

        If AuthenticationCode = otp Then
            OK = True
        Else
            OK = False
        End If

        Return OK

    End Function


    ''' <summary>
    ''' Generate an OTP valid at the passed time.
    '''
    ''' The time will be converted to UTC so all times generated by clients can be
    ''' correctly converted and validated on the server
    ''' </summary>
    ''' <param name="Time"></param>
    ''' <returns></returns>
    Private Function GenerateCode(ByVal Time As DateTime) As String

        Dim offset As Integer
        Dim counter As Byte()
        Dim hmac As HMACSHA1

        ' Adapted from:
        ' https://en.wikipedia.org/wiki/Time-based_One-time_Password_Algorithm

        counter = BitConverter.GetBytes(ToUnixSeconds(Time) \ 30).ToArray()

        ' convert to big-endian
        Array.Reverse(counter)

        ' Apply DK algo
        hmac = New HMACSHA1(secretKey)

        Try
            Dim hash As Byte() = hmac.ComputeHash(counter)

            ' Last 4 bits (nibble)
            offset = hash.Last() And &HF

            ' Truncate
            Dim binaryCode As Integer = ((hash(offset + 0) And &H7F) << 24) _
                Or (CInt(hash(offset + 1)) << 16) _
                Or (CInt(hash(offset + 2)) << 8) _
                Or (hash(offset + 3))
            Dim Code As Integer = binaryCode Mod 1000000

            ' Leading zeros are kept, e.g. 42 becomes "000042"; Validate compares strings, so
            ' codes must arrive as six digits.
            GenerateCode = Code.ToString().PadLeft(6, "0"c)
        Finally
            If hmac IsNot Nothing Then

                CType(hmac, IDisposable).Dispose()
            End If
        End Try
    End Function

    Private Function BinaryToInteger(ByVal bits As String) As Integer

        Dim position As Integer
        Dim result As Integer = 0

        For position = 0 To bits.Length - 1
            ' Reads the string most significant bit first, e.g. "00001010" gives 10; 8-bit chunks
            ' keep the result within 0 to 255.
            If bits(bits.Length - 1 - position) = "1"c Then
                result = CInt(result + 2 ^ position)
            End If
        Next

        Return result
    End Function

    Private Function Base32Decode(ByVal secret As String) As Byte()

        Dim bytes As List(Of Byte)
        Dim bits As String
        Dim index As Integer
        Dim chunk As String
        Dim i As Integer

        secret = secret.ToUpper()
        bytes = New List(Of Byte)
        bits = ""

        For i = 0 To secret.Length - 1
            If Not CStr(Global.StringTable.StringTable.GetMessageText(279066)).Contains(CStr(secret(i))) Then
                ' One character outside the alphabet, after uppercasing, rejects the whole secret.
                Return Nothing
            End If
            ' Each character adds its alphabet position as 5 bits, e.g. 16 characters give 80
            ' bits, exactly 10 bytes.
            bits &= Convert.ToString(CStr(Global.StringTable.StringTable.GetMessageText(279066)).LastIndexOf(secret(i)), 2).PadLeft(5, "0"c)
        Next

        index = 0
        While index < bits.Length
            chunk = bits.Substring(index)
            If chunk.Length > 8 Then
                chunk = bits.Substring(index, 8)
            Else
                ' Leftover bits are zero-padded into one more byte, e.g. 1 character gives 5 bits
                ' and one byte.
                chunk = chunk.PadRight(8, "0"c)
            End If
            bytes.Add(CByte(BinaryToInteger(chunk)))
            index += 8
        End While

        Return bytes.ToArray()
    End Function

    Private Shared Function ToUnixSeconds(ByVal value As DateTime) As Long
        ' Rounds rather than truncates, so a time within half a second before a step boundary
        ' falls into the next step.
        Return Convert.ToInt64(Math.Round((value - UnixEpoch).TotalSeconds))
    End Function

End Class
End Namespace
