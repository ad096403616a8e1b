Partial Public Class Core

    ''' <summary>Hours written as a decimal number in payroll files, e.g. 7.50.</summary>
    Public Const csDecimalTimeFormat As String = "0.00"

    ''' <summary>
    ''' Pieces the program puts around what the cloud sends out by e-mail.
    ''' </summary>
    Public NotInheritable Class Cloud
        ''' <summary>The start of an HTML e-mail; the program adds the head, the body and the closing tag.</summary>
        Public Const EmailHtml As String = "<!DOCTYPE html><html>"
    End Class

End Class
