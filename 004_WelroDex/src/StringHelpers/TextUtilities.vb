Imports Microsoft.VisualBasic
Imports System

Namespace StringHelpers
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
End Namespace
