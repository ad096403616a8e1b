' Holds the roster form's combo box, button, leave view and welcome control, builds a version line
' from the assembly name, version numbers and default site name, and flags the form as loaded.
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports C1.C1Pdf
Imports C1.C1Schedule
Imports System.ServiceModel
Imports System.ServiceModel.Security
Imports System.Reflection
Imports C1.C1Report
Imports Renci

Namespace RosterForms
Partial Friend Class RosterForm
    Inherits System.Windows.Forms.Form
    Public WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Public WithEvents btnOther As System.Windows.Forms.Button
    Private WithEvents mRosterControl As RosterForm.ILeaveView
    Private WithEvents ctlWelcome As WelroDex.uctWelcome

    ''' <summary>
    ''' Returns by appending to the function name: assembly name, then major, minor, build and
    ''' revision numbers and the default site name, each followed by looked-up separator text.
    ''' </summary>
    Private Function BuildVersionInfo() As String

        BuildVersionInfo = My.Application.Info.AssemblyName & LoadResourceString(51200) & My.Application.Info.Version.Major.ToString() & StringTable.StringTable.GetMessageText(17374)
        BuildVersionInfo &= My.Application.Info.Version.Minor.ToString() & LoadResourceString(17374)
        BuildVersionInfo &= My.Application.Info.Version.Build.ToString() & StringTable.StringTable.GetMessageText(51208)

        BuildVersionInfo &= My.Application.Info.Version.Revision.ToString() & StringTable.StringTable.GetMessageText(44902) & App.RosterHelpers.DefaultSiteName & LoadResourceString(16844)

    End Function

    ''' <summary>
    ''' Sets the form's loaded flag to True.
    ''' </summary>
    Public Sub MarkLoaded()

        _isLoaded = True

    End Sub

End Class
End Namespace
