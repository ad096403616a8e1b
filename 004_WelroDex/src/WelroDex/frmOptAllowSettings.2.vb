' Holds the state of the optional allowance settings form and converts prompt types between enum
' names and display text. The parameterless constructor only builds the form. The list constructor
' also fills retOptAllowances from the given list and marks the form as opened from a role screen.
Imports ObsaTo
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmOptAllowSettings
    Inherits System.Windows.Forms.Form

    Private Tools As New Utils

    Dim SortedCounts As New SortedList(Of String, Integer)

#Region " Properties and Events "

    Public fromroleScreen As Boolean = False

#End Region

#Region " Constructors "
    ''' <summary>
    ''' The site's optional allowance settings on their own, saved to the site's settings rather
    ''' than handed back to a role screen.
    ''' </summary>
    Sub New()
        InitializeComponent()
    End Sub

    Sub New(ByVal currOptAllowances As APIIDList(Of OptAllowance))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        retOptAllowances = _comodMain.BridatoAPIClone(Of APIIDList(Of OptAllowance))(currOptAllowances)
        fromroleScreen = True

    End Sub


#End Region

#Region " Control Events "



#End Region


#Region " Other Functions "
    Dim HasChanges As Boolean = False


    Public Function GetPromptTypeDescription(Pt As AllowancePromptType) As String
        ' Underscores become spaces, then "e 4 e " becomes "/", so the enum name Ae_4_e_B shows as
        ' "A/B".
        Return System.Enum.GetName(GetType(AllowancePromptType), Pt).Replace("_", " ").Replace("e 4 e ", "/")
    End Function
    Public Function EncodePromptTypes(Txt As String) As Integer
        EncodePromptTypes = -1
        For i As Integer = 0 To [Enum].GetValues(GetType(AllowancePromptType)).Length - 1
            ' Rebuilds each value's display text the same way as GetPromptTypeDescription. With no
            ' match the result stays -1, and a later match overwrites an earlier one.
            If System.Enum.GetName(GetType(AllowancePromptType), [Enum].GetValues(GetType(AllowancePromptType)).GetValue(i)).Replace("_", " ").Replace("e 4 e ", "/") = Txt Then
                EncodePromptTypes = CType([Enum].GetValues(GetType(AllowancePromptType)).GetValue(i), Integer)
            End If

        Next
        Exit Function

    End Function
#End Region

End Class
End Namespace
