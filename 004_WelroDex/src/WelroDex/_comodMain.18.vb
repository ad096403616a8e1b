' Prepares payroll export and session state for the current site and supplies small shared
' helpers. The combined-file check builds a CompanyFileIndex that maps each company file to its
' sites' full names. It marks the sites the user checked, rejects the run if the index reports a
' naming mismatch, then deletes output files that the export would recreate. Other routines pick
' payroll credentials from global or local settings, load command-line API logins, reload
' location, user and GarviDex settings after a site switch, and measure text or filter departments
' for the logged-in user.
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports C1.C1Report
Imports System.IO
Imports System.Security.Cryptography
Imports MemCompressor
Imports System.Math
Imports System.Reflection
Imports System.Web
Imports WelroDex.CalculationsUtilsv2_0
Imports WelroDex.ClocksUtilsv2_0
Imports WelroDex.DepartmentUtilsv2_0
Imports WelroDex.EmployeeUtilsv2_2
Imports WelroDex.GroupsUtilsv2_0
Imports WelroDex.LocationOptionsUtilsv2_0
Imports WelroDex.PayGroupsUtilsv2_0
Imports WelroDex.PaysUtilsv2_0
Imports WelroDex.ReportsUtilsv2_0
Imports WelroDex.RolesUtilsv2_0
Imports WelroDex.SecurityUtilsv2_0
Imports WelroDex.ShiftsUtilsv2_1
Imports WelroDex.SitesUtilsv2_0
Imports WelroDex.UserSettingsUtilsv2_0
Imports WelroDex.Cloud.Session
Imports MessageDialogs
Imports Licensing
Imports App

Namespace WelroDex
Partial Public Module _comodMain

    ''' <summary>
    ''' Returns False only on a naming mismatch, before any file is deleted. Otherwise it returns
    ''' True after deleting the existing output files.
    ''' </summary>
    Public Function CheckForCombinedFileIssuesAndDeleteExistingFiles(ByVal Form As Form, ByVal PayrollFormat As enmPayrollFormat, Mappings As clGlobalSettings.MyobSettings, DateEnding As DateTime, CheckedSiteNames As List(Of String)) As Boolean
        Dim CoFiles As New CompanyFileIndex
        For i = 0 To Mappings.CompanyFiles.Count - 1
            ' The first mapping for a company file creates its entry. Later mappings for the same
            ' file add further site names to that entry, and a name already in the group is not
            ' added twice.
            Dim iCF = CoFiles.FindIndexByKey(Mappings.CompanyFiles(i).CompanyFile)
            If iCF <> -1 Then
                ' A mapping whose site name is not in GarviDex.Sites is ignored.
                Dim TheSite = GarviDex.Sites.IndexOf(Mappings.CompanyFiles(i).SiteName)
                If TheSite <> -1 Then
                    If CoFiles.IndexOfGroup(iCF, GarviDex.Sites(TheSite).FullSiteName) = -1 Then
                        CoFiles(iCF).Entries.Add(New CompanyFileIndex.RosterEntry(GarviDex.Sites(TheSite).FullSiteName))
                    End If
                End If
            Else
                Dim TheSite = GarviDex.Sites.IndexOf(Mappings.CompanyFiles(i).SiteName)
                If TheSite <> -1 Then
                    CoFiles.Add(New CompanyFileIndex.CompanyFileEntry(Mappings.CompanyFiles(i).CompanyFile, GarviDex.Sites(TheSite).FullSiteName))
                End If
            End If
        Next
        'Keep a list of the company files that will end up being combined
        Dim CombinedSiteNames As New List(Of String)
        ' For each checked site, only the first matching entry across all company files is marked
        ' Selected. The title of that company file is recorded once, so two checked sites in one
        ' file give one combined file name.
        For i = 0 To CheckedSiteNames.Count - 1
            For j = 0 To CoFiles.Count - 1
                Dim SiteFoundInFile = False
                For k = 0 To CoFiles(j).Entries.Count - 1
                    If CoFiles(j).Entries.Item(k).Name2 = CheckedSiteNames.Item(i) Then
                        CoFiles(j).Entries.Item(k).Selected = True
                        If Not CombinedSiteNames.Contains(CoFiles(j).Title) Then
                            CombinedSiteNames.Add(CoFiles(j).Title)
                        End If
                        SiteFoundInFile = True
                        Exit For
                    End If
                Next
                If SiteFoundInFile Then Exit For
            Next
        Next
        'Check if any site names are not included in the roster
        Dim xCF As String = ""
        Dim xiCF As Integer = -1
        ' When the index reports a group with unselected entries, those entry names are joined one
        ' per line into the message. No files are deleted in this case.
        If Not CoFiles.TryFindSelectedGroup(xCF, xiCF) Then
            'If not then just tell user to upload the filelist and exit the function
            Dim names As String = ""
            For i = 0 To CoFiles(CInt(xCF)).Entries.Count - 1
                If Not CoFiles(CInt(xCF)).Entries.Item(i).Selected Then
                    If names <> "" Then names += vbNewLine
                    names += CoFiles(CInt(xCF)).Entries.Item(i).Name2
                End If
            Next
            MessageBoxCompat.ShowMessage(Form, "Naming mismatch with the company files, please upload the file list to have the following names recognised: " & names, MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If
        'Get rid of existing files
        For i = 0 To CombinedSiteNames.Count - 1
            ' The file name is the output path, the sanitised company file title, a space, and
            ' DateEnding in the shared date format. For example, the title "North" with a Reckon
            ' IIF export gives TSOutputPath\North <date>.iif, and any other format gives .csv.
            Dim FileName As String = LocOpts.Control.TSOutputPath & "\" & RemoveInvalidFileNameChars(CombinedSiteNames.Item(i)) & " " & Format(DateEnding, strDateFormatv2_0) & If(PayrollFormat = enmPayrollFormat.RECKON_IIF_FILE, ".iif", ".csv")
            If My.Computer.FileSystem.FileExists(FileName) Then
                My.Computer.FileSystem.DeleteFile(FileName)
            End If
        Next
        Return True
    End Function

    Public Function GetUserIdForPayrollSystem(ByVal Mappings As clGlobalSettings.MyobSettings) As String
        ' When credentials are stored globally, the value comes from the shared mappings.
        ' Otherwise it comes from this location's local options; the three getters that follow use
        ' the same rule.
        If LocOpts.StorePayrollCredentialsGlobally Then
            Return Mappings.UserID
        End If
        Return LocOpts.LocalPayrollUserID
    End Function

    Public Function GetPasswordForPayrollSystem(ByVal Mappings As clGlobalSettings.MyobSettings) As String
        If LocOpts.StorePayrollCredentialsGlobally Then
            Return Mappings.Password
        End If
        Return LocOpts.LocalPayrollPassword
    End Function

    Public Function GetMyMYOBEmailForPayrollSystem(ByVal Mappings As clGlobalSettings.MyobSettings) As String
        If LocOpts.StorePayrollCredentialsGlobally Then
            Return Mappings.MyMYOBEmail
        End If
        Return LocOpts.LocalPayrollMyMYOBEmail
    End Function

    Public Function GetMyMYOBPasswordForPayrollSystem(ByVal Mappings As clGlobalSettings.MyobSettings) As String
        ' The condition is written the other way round from the sibling getters, but the result is
        ' the same.
        If Not LocOpts.StorePayrollCredentialsGlobally Then
            Return LocOpts.LocalPayrollMyMYOBPassword
        End If
        Return Mappings.MyMYOBPassword
    End Function

    Public Function SetupPureAPIFromCommandLine(ByVal Form As Form, ByVal SiteCode As String, ByRef inoutEngUsername As String, Optional ForceLoginDetails As Boolean = True) As Boolean

        If ForceLoginDetails Then
            modSession.ForceLoginDetails("", SiteCode, "", True)
        End If

        ' The API details come from the second command-line argument, split on apisep into
        ' alternating tokens.
        Dim args = My.Application.CommandLineArgs.Item(1).Split(apisep).ToList

        ' The token count must be even and at least four. Tokens 0 to 3 are the engineer username,
        ' the engineer email, the API key and the API secret, and any pairs after them are logins.
        If args.Count Mod 2 = 0 AndAlso args.Count >= 4 Then
            inoutEngUsername = args.Item(0)
        Else
            MessageBoxCompat.ShowMessage(Form, "Not enough arguments", MsgBoxStyle.OkOnly, Nothing)
            Return False
        End If

        ' Each value token loses its first seven characters, so every token from index 1 onward
        ' must be at least seven characters long or Substring throws.
        gsSystemEngineerEmailFromCommandLine = args.Item(1).Substring(7)

        AppCredentials.APIKey = args.Item(2).Substring(7)

        AppCredentials.APISecret = args.Item(3).Substring(7)

        ' Location options are read before the login list is cleared and refilled, so the written
        ' file keeps its other settings.
        ReadLocOpts(Form, "", "")

        LocOpts.APILogins.Clear()

        Dim count = args.Count - 2

        Dim i = 4
        ' This takes pairs from index 4 up to Count - 2. For example, eight tokens give count 6,
        ' so the loop runs at i = 4 and i = 6 and adds two logins (tokens 4–5 and 6–7).
        While i <= count
            Dim APILogin = New clLocOpts.clAPILoginEntry
            APILogin.DisplayName = args.Item(i).Substring(7)
            APILogin.Email = args.Item(i + 1).Substring(7)
            LocOpts.APILogins.Add(APILogin)
            i += 2
        End While

        WriteLocOpts(Form)

        Return True

    End Function

    ''' <summary>
    ''' Returns an empty list when pay is Nothing. Otherwise it returns, in role order, each role
    ''' that applies to pay's group name and has NAExceptions set. The overload below applies the
    ''' same rule to ObsaTo.Core types.
    ''' </summary>
    Public Function GetRolesToExcludeFromExceptions(ByVal pay As clGroups.clGroup, ByVal grpUse As clGroups.clPayGroup) As List(Of String)
        Dim ListOfRolesToExcludeFromExceptions As New List(Of String)
        If pay IsNot Nothing Then
            For k = 0 To grpUse.Roles.Count - 1
                If grpUse.Roles(k).ApplicGroups.Contains(pay.Name) AndAlso grpUse.Roles(k).NAExceptions Then
                    ListOfRolesToExcludeFromExceptions.Add(grpUse.Roles(k).Name)
                End If
            Next
        End If

        Return ListOfRolesToExcludeFromExceptions

    End Function

    Public Function GetRolesToExcludeFromExceptions(ByVal pay As ObsaTo.Core.Group, ByVal grpUse As ObsaTo.Core.PayGroup) As List(Of String)
        Dim ListOfRolesToExcludeFromExceptions As New List(Of String)
        If pay IsNot Nothing Then
            For k = 0 To grpUse.Roles.Count - 1
                If grpUse.Roles(k).ApplicGroups.Contains(pay.Name) AndAlso grpUse.Roles(k).NAExceptions Then
                    ListOfRolesToExcludeFromExceptions.Add(grpUse.Roles(k).Name)
                End If
            Next
        End If

        Return ListOfRolesToExcludeFromExceptions

    End Function

    Public Sub UpdatePayLevelBatch(ByVal Form As Form)

        ' A centralised payroll bureau location keeps its batch values. Every other location
        ' clears the Batch of each pay level.
        If GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau Then
            Exit Sub
        End If

        Dim upperpayIndex = PayLevels.Count - 1

        For payIndex = 0 To upperpayIndex

            If PayLevels(payIndex).Batch = "" Then
                Continue For
            End If

            PayLevels(payIndex).Batch = ""

        Next

    End Sub

    Public Function PrepAfterSwitchingSites(ByVal Form As Form, Optional SuppressAllErrorMessages As Boolean = False) As Boolean

        'we need to load up the important settings, locationOptions needed because it can get out of sync and doesn't have the key
        'userSettings needed because the managed lists could get out of sync and key is wrong
        'and garvidex settings because it keeps the site list in order and without duplicates for all users

        'continuing problem where reading these files errors.
        Dim gLocationOptions As ObsaTo.Core.LocationOptions = Nothing
        ' With exactly five command-line arguments, location options come from the local file.
        ' Otherwise they come from the API.
        If My.Application.CommandLineArgs.Count = 5 Then
            LocationOptionsFile.Read(Form, gLocationOptions)
        Else
            If ForcePrivateCloudForSingleSites Then
                ' In this branch the first available options are taken, and ItemCount is then set
                ' from their Mongo_Id. The Read call below instead passes ItemCount to the API
                ' read.
                If Not LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.GetFirstAvailable(Form, modSession.Username, gOrigLocationOptions, gLocationOptions, False, False) Then
                    Return False
                End If

                RosterHelpers.ItemCount = CInt(gOrigLocationOptions.Mongo_Id)
            Else
                If Not LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.Read(Form, modSession.Username, RosterHelpers.ItemCount, gOrigLocationOptions, gLocationOptions, False, SuppressAllErrorMessages) Then
                    Return False
                End If
            End If
        End If

        'load up the location options and set as in frmStart, always done here even for cache source type.
        LocOpts = LocationOptionsUtilsv2_0.modAPILocationOptionsv2_0.ConvertToOldLocOptsFormat(gLocationOptions, gCurrentLoginSettings)

        ' Each remaining load runs only if the previous one succeeded. The first failure returns
        ' False and leaves the later settings as they were.
        If Not UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Read(Form, modSession.Username, Nothing, UserSettings, False, SuppressAllErrorMessages) Then
            Return False
        End If

        Dim UnusedButRefRequired As Boolean = False

        If Not ReadGarviDexSettingsFromAPI(Form, GarviDex, False, SuppressAllErrorMessages, UnusedButRefRequired) Then
            Return False
        End If

        Return True

    End Function

    Private Function CanAccessTestingFeatures() As Boolean

        Dim retval As Boolean
        ' AndAlso binds tighter than OrElse. Access is therefore granted when there are no sites,
        ' the version string matches and the username has one of the two prefixes, or when the
        ' user type is DEMO_BRIDATO or TESTING.
        If Access.Sites.Count = 0 AndAlso My.Application.Info.Version.ToString = "1.0.0.1" AndAlso
            (modSession.Username.StartsWith("testuser2") OrElse modSession.Username.StartsWith(LookupString(258590))) _
            OrElse
            Access.UserType = UserType.DEMO_BRIDATO _
            OrElse
            Access.UserType = UserType.TESTING Then
            retval = True
        End If

        Return retval

    End Function

    ''' <summary>
    ''' Pass in the font used to represent the text in the label
    ''' </summary>
    ''' <param name="text"></param>
    ''' <param name="Width"></param>
    ''' <param name="pFont"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function measureStringHeight(text As String, Optional Width As Integer = -1, Optional pFont As Font = Nothing) As Integer
        Dim objLabel As New Label
        Dim graphicsObj As Graphics
        Dim Size As New SizeF

        If pFont Is Nothing Then
            pFont = New Font("Verdana", 12, FontStyle.Regular)
        End If

        ' A throwaway Label supplies a Graphics object for measuring, and both are disposed once
        ' the size is read.
        graphicsObj = objLabel.CreateGraphics()

        ' A Width of -1 means no wrapping. Any other value makes MeasureString wrap the text at
        ' that width, so the height grows with the number of lines.
        If Width <> -1 Then
            Size = graphicsObj.MeasureString(text, pFont, Width)  ' Return the size in pixels
        Else
            Size = graphicsObj.MeasureString(text, pFont)         ' Return the size in pixels
        End If

        objLabel.Dispose()
        graphicsObj.Dispose()

        ' The Single height is converted implicitly to Integer, which rounds rather than
        ' truncates.
        Return Size.Height

    End Function

    ''' <summary>
    ''' Pass in the font used to represent the text in the label
    ''' </summary>
    ''' <param name="text"></param>
    ''' <param name="pFont"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function measureStringWidth(text As String, Optional pFont As Font = Nothing) As Integer

        Dim objLabel As New Label
        Dim graphicsObj As Graphics
        Dim Size As New SizeF

        If pFont Is Nothing Then
            pFont = New Font("Verdana", 12, FontStyle.Regular)
        End If

        graphicsObj = objLabel.CreateGraphics()

        Size = graphicsObj.MeasureString(text, pFont)         ' Return the size in pixels

        objLabel.Dispose()
        graphicsObj.Dispose()

        ' Measures a single unwrapped line, and the Single width is rounded to Integer in the same
        ' way.
        Return Size.Width

    End Function

    Public Function GetRestrictedDepartmentsList() As List(Of String)
        Dim result As New List(Of String)
        For deptIndex = 0 To Depts.Items.Count - 1
            ' A system engineer, or a user with no accessible departments listed, sees every
            ' department. Any other user sees only the departments named in their list.
            If Not (Access.IsSystemEngineer OrElse
                   Access.Users(Access.LoggedInUserIndex).AccessibleDepartments.Count = 0 OrElse
                   Access.Users(Access.LoggedInUserIndex).AccessibleDepartments.Contains(Depts.Items.Item(deptIndex).Name)) Then
                Continue For
            End If
            ' Department names are kept once each, in the order they are first seen.
            If result.Contains(Depts.Items.Item(deptIndex).Name) Then Continue For ' department already there...
            result.Add(Depts.Items.Item(deptIndex).Name)
        Next
        Return result
    End Function

End Module
End Namespace
