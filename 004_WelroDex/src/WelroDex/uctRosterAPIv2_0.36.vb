' Builds a sorted, code-keyed map of staff from the items in _comodFiles.StaffAPI at the time of
' the call, and offers an empty theme hook that subclasses can override.
#Region "Imports"
Imports BridaTo_AES
Imports System.ServiceModel
Imports System.Drawing.Printing
Imports WelroDex.Roster.clsComodityAPIv2_0
Imports qs           'Optional Keysets
Imports flg          'Optional Flags
Imports sk
Imports C_
Imports comod
Imports C1.C1Pdf
Imports Rc4
Imports shft
Imports stf
Imports WelroDex.DialogHelper
Imports ObsaTo
Imports ObsaTo.Services.Client.Common
Imports ObsaTo.Core.Types.Common
Imports ObsaTo.Core.Windows.Forms.DropDown
Imports ObsaTo.Core.Roster.Shift
Imports WelroDex.uctPayrollExport_KR
Imports WelroDex.DraggableTabControl
Imports WelroDex.uctRosterAPI
#End Region

Namespace WelroDex
Partial Friend Class uctRosterAPIv2_0
    Inherits UserControl
    Implements frmStaffSelect_API.iParent,
                RosterForms.RosterForm.ILeaveView,
                RosterDayPicker.DayPickerForm.IDayCopyTarget,
                ReportLibrary.DayRosterForm.IRosterCopier

#Region "Framework Module Interfaces"
    ''' <summary>
    ''' Empty here; derived controls override it.
    ''' </summary>
    Public Overridable Sub UpdateParentBrandTheme()
    End Sub
#End Region

#Region "Full Staff List"
    ''' <summary>
    ''' Each call replaces mFullStaffList with a new list, so any earlier entries are dropped.
    ''' </summary>
    Protected Sub SetupFullStaffList()
        'stuff the list view of full staff
        mFullStaffList = New SortedList(Of String, ObsaTo.Core.StaffListItem)

        ' This is the last index, so an empty Items gives -1 and the loop never runs.
        Dim mRCount As Integer = _comodFiles.StaffAPI.Items.Count - 1
        Dim n As Integer = 0
        Dim ts As ObsaTo.Core.StaffListItem
        Dim tc As String

        While n <= mRCount
            ts = _comodFiles.StaffAPI.Items(n)

            'get the staff code
            tc = ts.Code

            'only add each staff code once
            If Not mFullStaffList.ContainsKey(tc) Then
                ' The first item with a given code wins. A later duplicate such as a second "A1"
                ' is skipped, because SortedList.Add throws on a repeated key.
                mFullStaffList.Add(tc, ts)
            End If

            n += 1
        End While
    End Sub
#End Region

End Class
End Namespace
