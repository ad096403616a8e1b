' Wraps remote roster operations (list published, delete, delete published copy, read, read
' published copy, read before submit, read shifts only) for a Windows Forms caller. Each public
' function fills a RosterRequest with the site name, any dates and BridaToAPIv2_0. It passes that
' request, the form and a worker delegate to _comodLockForm.DoProcess, then checks the flag on the
' typed result to decide success. On success the function copies the result's data into ByRef
' outputs. On failure it shows the result's message in a message box, or, for the two published
' reads, e-mails a diagnostic report built with LocationForSupportEmail.
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports ObsaTo.Core


Namespace WelroDex.RosterUtilsv2_0
Partial Public Module modAPIRosterv2_0

#Region " List Published "
    ''' <summary>
    ''' Returns True and sets outRosterList only when the ProcessResult has IsEnabled set. Otherwise
    ''' outRosterList keeps whatever the caller passed in, and no box is shown to the user; a
    ''' support e-mail is sent instead.
    ''' </summary>
    Public Function ListPublished(
        ByVal Form As System.Windows.Forms.Form,
        ByVal SiteName As String,
        ByRef outRosterList As ObsaTo.Core.RosterList,
        Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

        ' Starts False, and each branch below assigns it explicitly before the single return at
        ' the end.
        Dim Success As Boolean

        '#Pre#
        '#Proc#
        Dim Args As New RosterRequest()
        Args.Title = SiteName
        Args.CoreRef = BridaToAPIv2_0

        ' The empty strings and Nothing are passed through as given. The final False is the
        ' argument that ReadPublishedCopy fills from SuppressErrors, so this call never asks
        ' DoProcess to suppress errors.
        Dim Results As ProcessResult = _comodLockForm.DoProcess(Form, AddressOf FetchPublishedRosters, Args, "", "", Nothing, ReEnableControlsOnSuccess, False)

        ' A Nothing result returns False silently, with no e-mail and no message box.
        If Not (Results Is Nothing) Then

            If Results.IsEnabled Then

                '#Post#

                outRosterList = Results.Rosters

                Success = True

            Else

                ' Both start as empty strings so that the report still has a value in each slot
                ' even when serialisation below fails.
                Dim sAPIData As String = ""
                Dim sELData As String = ""

                ' A failure to serialise GarviDex must not stop the report, so the exception text
                ' is put in the report instead.
                Try
                    sAPIData = JSON_Serialise(GarviDex)
                Catch ex As Exception
                    sAPIData = ex.ToString()
                End Try

                Try
                    ' Serialises the reduced object from LocationForSupportEmail instead of
                    ' AppCredentials itself, so only the fields picked there reach the mail body.
                    sELData = JSON_Serialise(LocationForSupportEmail())
                Catch ex As Exception
                    sELData = ex.ToString()
                End Try

                ' The body is a heading (12434) followed by three labelled sections: labels 12504,
                ' 12516 and 12552 precede the result text, the GarviDex JSON and the location
                ' JSON, in that order.
                Dim mesg As String = StringTable.StringTable.GetMessageText(12434)

                mesg = mesg & StringTable.StringTable.GetMessageText(12504) & Results.Text
                mesg = mesg & StringTable.StringTable.GetMessageText(12516) & sAPIData
                mesg = mesg & StringTable.StringTable.GetMessageText(12552) & sELData

                ' The current Username is placed between texts 12622 and 4832 in the third
                ' argument.
                SendEmailViaCloud(StringTable.StringTable.GetMessageText(6004), StringTable.StringTable.GetMessageText(12578), _
                            StringTable.StringTable.GetMessageText(12622) & WelroDex.Cloud.Session.modSession.Username & StringTable.StringTable.GetMessageText(4832), _
                            mesg, Nothing)

                ' The report goes only by e-mail; the user sees no message from this function when
                ' the listing fails.
                Success = False

            End If

        Else

            Success = False

        End If

        '#Final#
        Return Success

    End Function

#End Region

#Region " Delete "
    ''' <summary>
    ''' Deletes the roster for a site and start date. True only when the DeleteResult has IsActive
    ''' set. On failure, Results.Name is shown as the message text, with the assembly name as the
    ''' caption.
    ''' </summary>
    Public Function Delete(
        ByVal Form As System.Windows.Forms.Form,
        ByVal SiteName As String,
        ByVal StartDate As Date,
        Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim Success As Boolean

        '#Pre#
        '#Proc#
        Dim Args As New RosterRequest()

        Args.Title = SiteName
        Args.StartDate = StartDate
        Args.CoreRef = BridaToAPIv2_0

        Dim Results As DeleteResult = _comodLockForm.DoProcess(Form, AddressOf DeleteRoster, Args, "", "", Nothing, ReEnableControlsOnSuccess, False)

        ' A Nothing result returns False at once, skipping the message box.
        If Results Is Nothing Then Return False
        If Results.IsActive Then

            '#Post#

            Success = True

        Else

            WelroDex.MessageBox.modMessageBox.Show(Form, Results.Name, My.Application.Info.AssemblyName)

            Success = False

        End If

        '#Final#
        Return Success

    End Function
#End Region

#Region " Delete Published Copy "

    ''' <summary>
    ''' Follows the same steps as Delete but runs the DeletePublishedRoster2 worker, and uses the
    ''' same IsActive flag and Name message on failure.
    ''' </summary>
    Public Function DeletePublishedRoster(
        ByVal Form As System.Windows.Forms.Form,
        ByVal SiteName As String,
        ByVal StartDate As Date,
        Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim Success As Boolean

        '#Pre#
        '#Proc#
        Dim Args As New RosterRequest()

        Args.Title = SiteName
        Args.StartDate = StartDate
        Args.CoreRef = BridaToAPIv2_0

        Dim Results As DeleteResult = _comodLockForm.DoProcess(Form, AddressOf DeletePublishedRoster2, Args, "", "", Nothing, ReEnableControlsOnSuccess, False)

        If Results Is Nothing Then Return False
        If Results.IsActive Then

            '#Post#
            Success = True

        Else

            WelroDex.MessageBox.modMessageBox.Show(Form, Results.Name, My.Application.Info.AssemblyName)

            Success = False

        End If

        '#Final#
        Return Success

    End Function

#End Region

#Region " Read "

    ''' <summary>
    ''' Fetches a roster for a site between StartDate and EndDate. It returns both the original
    ''' roster and the roster to change, and a ReadResult with IsDirty set counts as success.
    ''' Failure shows Results.Notes to the user.
    ''' </summary>
    Public Function Read(
        ByVal Form As System.Windows.Forms.Form,
        ByVal SiteName As String,
        ByVal StartDate As Date,
        ByVal EndDate As Date,
        ByVal stfUse As ObsaTo.Core.StaffList,
        ByRef outOrigRoster As ObsaTo.Core.Roster,
        ByRef outRosterToChange As ObsaTo.Core.Roster,
        Optional ByVal ReEnableControlsOnSuccess As Boolean = True,
        Optional ByVal ProceedValidation As Boolean = True) As Boolean

        Dim Success As Boolean

        '#Pre#
        '#Proc#
        Dim Args As New RosterRequest()

        Args.Title = SiteName
        Args.StartDate = StartDate
        Args.EndDate = EndDate
        Args.CoreRef = BridaToAPIv2_0

        Dim Results As ReadResult = _comodLockForm.DoProcess(Form, AddressOf FetchRosterList, Args, "", "", Nothing, ReEnableControlsOnSuccess, False)

        If Not (Results Is Nothing) Then

            If Results.IsDirty Then

                '#Post#

                outOrigRoster = Results.OriginalRoster

                ' Both outputs are assigned before validation, and validation is passed only
                ' outRosterToChange, so outOrigRoster is left as the service returned it.
                outRosterToChange = Results.TargetRoster

                'should we proceed with lazy manager's validation procedure
                If (ProceedValidation) Then

                    ' Validation runs only when ProceedValidation is True. It uses the staff list,
                    ' every department name from GarviDex and StartDate (not EndDate), with False
                    ' as the last argument.
                    ConsolidateValidateRoster(outRosterToChange, SiteName, stfUse,
                                              GarviDex.GetAllDepartmentNames(),
                                              StartDate, False)

                End If

                Success = True

            Else

                WelroDex.MessageBox.modMessageBox.Show(Form, Results.Notes, My.Application.Info.AssemblyName)

                Success = False

            End If

        Else

            Success = False

        End If
        '#Final#
        Return Success

    End Function

#End Region

#Region " Read Published Copy "

    ''' <summary>
    ''' Fetches only the published roster to change. SuppressErrors is forwarded as DoProcess's last
    ''' argument. Unlike Read, a failure sends a support e-mail rather than showing a message box,
    ''' and no validation is run.
    ''' </summary>
    Public Function ReadPublishedCopy(
        ByVal Form As System.Windows.Forms.Form,
        ByVal SiteName As String,
        ByVal StartDate As Date,
        ByVal EndDate As Date,
        ByRef outRosterToChange As ObsaTo.Core.Roster,
        Optional ByVal ReEnableControlsOnSuccess As Boolean = True,
        Optional ByVal SuppressErrors As Boolean = False) As Boolean

        Dim Success As Boolean

        '#Pre#
        '#Proc#
        Dim Args As New RosterRequest()

        Args.Title = SiteName
        Args.StartDate = StartDate
        Args.EndDate = EndDate
        Args.CoreRef = BridaToAPIv2_0

        ' Uses the FetchPublishedRosterList worker, and the same IsDirty flag decides success.
        Dim Results As ReadResult = _comodLockForm.DoProcess(Form, AddressOf FetchPublishedRosterList,
                                                             Args, "", "", Nothing, ReEnableControlsOnSuccess,
                                                             SuppressErrors)

        If Not (Results Is Nothing) Then

            If Results.IsDirty Then

                '#Post#

                outRosterToChange = Results.TargetRoster

                Success = True

            Else

                ' Collects the same two diagnostic strings as ListPublished, again falling back to
                ' exception text so the e-mail is always sent.
                Dim sLSoftData As String = ""
                Dim sLocalData As String = ""

                Try
                    sLSoftData = JSON_Serialise(GarviDex)
                Catch ex As Exception
                    sLSoftData = ex.ToString()
                End Try

                Try
                    sLocalData = JSON_Serialise(LocationForSupportEmail())
                Catch ex As Exception
                    sLocalData = ex.ToString()
                End Try

                ' Uses heading 12682 and Results.Notes where ListPublished uses 12434 and
                ' Results.Text. The section labels and subject texts are the same.
                Dim mesg As String = StringTable.StringTable.GetMessageText(12682)

                mesg = mesg & StringTable.StringTable.GetMessageText(12504) & Results.Notes
                mesg = mesg & StringTable.StringTable.GetMessageText(12516) & sLSoftData
                mesg = mesg & StringTable.StringTable.GetMessageText(12552) & sLocalData

                SendEmailViaCloud(StringTable.StringTable.GetMessageText(6004), StringTable.StringTable.GetMessageText(12578), _
                            StringTable.StringTable.GetMessageText(12622) & WelroDex.Cloud.Session.modSession.Username & StringTable.StringTable.GetMessageText(4832), _
                            mesg, Nothing)

                ' Returns False after the e-mail whether or not SuppressErrors was set; that flag
                ' only reaches DoProcess.
                Success = False

            End If

        Else

            Success = False

        End If
        '#Final#
        Return Success

    End Function

#End Region

#Region " Read Pre-Submit "

    ''' <summary>
    ''' Works like Read but uses the FetchRostersPreSubmit worker, has no ProceedValidation switch,
    ''' and always validates the roster to change on success.
    ''' </summary>
    Public Function ReadPreSubmit(
        ByVal Form As System.Windows.Forms.Form,
        ByVal SiteName As String,
        ByVal StartDate As Date,
        ByVal EndDate As Date,
        ByVal stfUse As ObsaTo.Core.StaffList,
        ByRef outOrigRoster As ObsaTo.Core.Roster,
        ByRef outRosterToChange As ObsaTo.Core.Roster,
        Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean

        Dim Success As Boolean

        '#Pre#
        '#Proc#
        Dim Args As New RosterRequest()

        Args.Title = SiteName
        Args.StartDate = StartDate
        Args.EndDate = EndDate
        Args.CoreRef = BridaToAPIv2_0

        Dim Results As ReadResult = _comodLockForm.DoProcess(Form, AddressOf FetchRostersPreSubmit, Args, "", "", Nothing, ReEnableControlsOnSuccess, False)

        If Not (Results Is Nothing) Then

            If Results.IsDirty Then

                '#Post#

                outOrigRoster = Results.OriginalRoster

                outRosterToChange = Results.TargetRoster

                ' Runs on every successful read, with the same arguments Read passes when its
                ' validation is enabled.
                ConsolidateValidateRoster(outRosterToChange, SiteName, stfUse,
                                          GarviDex.GetAllDepartmentNames(),
                                          StartDate, False)

                Success = True

            Else

                WelroDex.MessageBox.modMessageBox.Show(Form, Results.Notes, My.Application.Info.AssemblyName)

                Success = False

            End If

        Else

            Success = False

        End If

        '#Final#
        Return Success

    End Function

#End Region

#Region " Read Shifts Only "

    ''' <summary>
    ''' Returns only the RosterShiftsList from the result, with no roster objects and no validation.
    ''' Failure shows Results.Notes in a message box.
    ''' </summary>
    Public Function ReadShiftsOnly(
        ByVal Form As System.Windows.Forms.Form,
        ByVal SiteName As String,
        ByVal StartDate As Date,
        ByVal EndDate As Date,
        ByRef outShifts As ObsaTo.Core.RosterShiftsList,
        Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean


        Dim Success As Boolean

        '#Pre#
        '#Proc#
        Dim Args As New RosterRequest()

        Args.Title = SiteName
        Args.StartDate = StartDate
        Args.EndDate = EndDate
        Args.CoreRef = BridaToAPIv2_0

        ' Uses the FetchRosterShiftsOnly worker; IsDirty on the ReadResult still decides success.
        Dim Results As ReadResult = _comodLockForm.DoProcess(Form, AddressOf FetchRosterShiftsOnly, Args, "", "", Nothing, ReEnableControlsOnSuccess, False)

        If Not (Results Is Nothing) Then

            If Results.IsDirty Then

                '#Post#

                outShifts = Results.RosterShifts

                Success = True

            Else

                WelroDex.MessageBox.modMessageBox.Show(Form, Results.Notes, My.Application.Info.AssemblyName)

                Success = False

            End If

        Else

            Success = False

        End If
        '#Final#
        Return Success

    End Function

#End Region

    ''' <summary>The location as the support e-mails give it: without its install code, API key and secret or sign-in tokens.</summary>
    Private Function LocationForSupportEmail() As Object
        ' The anonymous type takes its property names from the AppCredentials members, so those
        ' names become the JSON keys in the report. Any member added here will appear in every
        ' support e-mail sent by ListPublished and ReadPublishedCopy.
        Return New With {AppCredentials.Server, AppCredentials.Username, AppCredentials.LocationName, AppCredentials.APILocId, AppCredentials.LastDiskSpaceNotification, AppCredentials.UserType}
    End Function

End Module
End Namespace
