Imports Microsoft.VisualBasic
Imports System

Namespace StringHelpers
    ' left out of the build: nothing calls it, and the site lookup table (LookupDS) of an old library stands nowhere here
#If False Then
    Module TextUtilities
        Public Function GetMessageByFlag(ByVal booleanbit As Boolean) As String
            Select Case booleanbit
                Case True
                    Return LookupDS.getSiteLookup("StaffTerminated_Yes")
                Case False
                    Return LookupDS.getSiteLookup("StaffTerminated_No")
            End Select
        End Function

        ''' <summary>
        ''' Reverse of GetMessageByFlag: only the Yes text, compared case-insensitively, gives True;
        ''' the No text or anything else gives False. Nothing throws at ToUpper.
        ''' </summary>
        Public Function MatchesTargetValue(ByVal txt As String) As Boolean
            Select Case txt.ToUpper
                Case LookupDS.getSiteLookup("StaffTerminated_Yes").ToUpper
                    Return True
                Case Else
                    Return False
            End Select
        End Function
    End Module
#End If
End Namespace
