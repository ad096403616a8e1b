' Declares two nested serializable snapshot classes that bundle a roster with its start date,
' rotation week and template name, one holding ObsaTo.Core rosters and one holding SolriNia.Core
' rosters.
Imports WelroDex.MessageBox
Imports C1.Win.C1Command
Imports WelroDex.ModedtStaffGrid
Imports System.Web.Script.Serialization
Imports WelroDex.clRosterItemFormat
Imports ObsaTo.Core

Imports WelroDex.Cloud.Session
Imports System.IO.Compression
Imports System.Runtime.Serialization.Formatters.Binary

Namespace RosterForms
Partial Friend Class RosterForm
    Inherits Form

    ''' <summary>
    ''' Serializable lets BinaryFormatter write the image, and that only succeeds if both roster
    ''' types are serializable as well.
    ''' </summary>
    <Serializable()> _
    Private Class AutoSaveImage

        Public Rosterv2_0 As ObsaTo.Core.Roster
        Public RosterOrigv2_0 As ObsaTo.Core.Roster
        Public StartDate As Date
        Public RotationWeek As Integer
        Public TemplateName As String


        Sub New()

        End Sub

        ''' <summary>
        ''' Fills only the two roster fields, so StartDate, RotationWeek and TemplateName keep their
        ''' defaults until set.
        ''' </summary>
        Sub New(ByVal Rosterv2_0 As ObsaTo.Core.Roster, ByVal RosterOrigv2_0 As ObsaTo.Core.Roster)
            Me.Rosterv2_0 = Rosterv2_0
            Me.RosterOrigv2_0 = RosterOrigv2_0
        End Sub

    End Class

    <Serializable()> _
    Private Class AutoSaveImageAPI1

        ''' <summary>
        ''' Holds a single roster, with no second roster beside it as AutoSaveImage has.
        ''' </summary>
        Public Rosterv1_0 As SolriNia.Core.Roster
        Public StartDate As Date
        Public RotationWeek As Integer
        Public TemplateName As String

        Sub New()

        End Sub

    End Class

End Class
End Namespace
