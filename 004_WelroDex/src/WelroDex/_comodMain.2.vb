Imports System.Net.Mail
Imports WelroDex.StaffUtilsv2_0

Namespace WelroDex
Partial Public Module _comodMain

#Region "Business Hours"


#Region "General use"

    ''' <summary>
    ''' Determines if the <see cref="WelroDex.BusinessHours">Business Hours</see> in <paramref name="SiteGarviDex"/> spans at least 
    ''' 1440 minutes (24 hours).
    ''' </summary>
    ''' <param name="SiteGarviDex">Indicates the settings to check.</param>
    ''' <returns>
    ''' Returns true if the <see cref="WelroDex.BusinessHours">Business Hours</see> in <paramref name="SiteGarviDex"/> span 
    ''' at least 1440 minutes.</returns>
    Public Function BusinessHoursSpanAtLeast24Hours(ByVal SiteGarviDex As clGarviDexSettings) As Boolean
        ' Comparing EndTime - 1440 against StartTime is the same test as EndTime - StartTime >=
        ' 1440. Keep >= so that this overload and the clPeriod overload give the same answer.
        Return SiteGarviDex.BusinessHours.Span.EndTime - 1440 >= SiteGarviDex.BusinessHours.Span.StartTime
    End Function

    ''' <summary>
    ''' Determines if the <see cref="WelroDex.BusinessHours">Business Hours</see> in <paramref name="BusinessHours"/> span at 
    ''' least 1440 minutes (24 hours).
    ''' </summary>
    ''' <param name="BusinessHours">Indicates the settings to check.</param>
    ''' <returns>
    ''' Returns true if the <see cref="WelroDex.BusinessHours">Business Hours</see> in <paramref name="BusinessHours"/> span 
    ''' at least 1440 minutes.</returns>
    Public Function BusinessHoursSpanAtLeast24Hours(ByVal BusinessHours As clPeriod) As Boolean
        ' Worked example in minutes: StartTime 360 and EndTime 1800 gives 1800 - 1440 = 360, which
        ' is >= 360, so an exact 24-hour span counts here.
        Return BusinessHours.EndTime - 1440 >= BusinessHours.StartTime
    End Function

    ''' <summary>
    ''' Determines if the <see cref="WelroDex.BusinessHours">Business Hours</see> in <see cref="GarviDex"/> span more than 
    ''' 1440 minutes (24 hours).
    ''' </summary>
    ''' <returns>
    ''' Returns true if the <see cref="WelroDex.BusinessHours">Business Hours</see> in <see cref="GarviDex"/> is greater 
    ''' than 1440.</returns>
    Public Function BusinessHoursSpanMoreThan24Hours() As Boolean
        ' Uses > where the overloads above use >=, so an exact 24-hour span returns False here.
        ' With StartTime 360 and EndTime 1800, this returns False while
        ' BusinessHoursSpanAtLeast24Hours returns True.
        Return GarviDex.BusinessHours.Span.EndTime - 1440 > GarviDex.BusinessHours.Span.StartTime
    End Function


#End Region

#End Region

#Region "Filenames"

    ''' <summary>
    ''' Removes known invaled filename characters from <paramref name="UserInput"/>.
    ''' </summary>
    ''' <param name="UserInput">Indicates the string to remove invalid filename characters from.</param>
    ''' <returns>Returns <paramref name="UserInput"/> with invalid filename characters removed.</returns>
    Public Function RemoveInvalidFileNameChars(ByVal UserInput As String) As String
        ' Removes every character that Path.GetInvalidFileNameChars reports, including the path
        ' separators, so the result can only be a bare file name.
        For Each InvalidChar In IO.Path.GetInvalidFileNameChars
            ' Each Char is widened to a String for Replace. Input made only of invalid characters
            ' comes back as "", so callers still need to check for an empty name.
            UserInput = UserInput.Replace(InvalidChar, "")
        Next

        Return UserInput
    End Function

#End Region

    ''' <summary>
    ''' Opens the Video Assist form if it is not alredy open and brings it to the front.  
    ''' If the Video Assist form is already open, brings it to the front.
    ''' </summary>    
    Sub StartVideoAssist()
        ' While a capture is running, the help window is neither opened nor brought forward.
        If AppSettings.ControlHelpers.CaptureInProgress Then Return

        Dim frmVA As Form = Nothing

        For Each fmX As Form In Application.OpenForms
            ' The form is found by its Name, so only one Video Assist window is ever kept.
            ' Renaming frmVideoAssist would break this check and open a new window on every call.
            If fmX.Name = "frmVideoAssist" Then
                fmX.BringToFront()
                ' An existing window is skinned and fitted to the screen again each time it is
                ' brought forward.
                Helpers2.SkinModule.SkinFormAndFitScreen(fmX, True)
                ' Returning inside the For Each loop stops the search before anything else happens
                ' to the OpenForms collection.
                Return
            End If
        Next

        'open it
        frmVA = New frmVideoAssist
        ' The skin is applied before Show, so the form first appears already skinned and fitted.
        Helpers2.SkinModule.SkinFormAndFitScreen(frmVA, True)

        With CType(frmVA, frmVideoAssist)
            .Show()
            .BringToFront()
        End With
    End Sub

    ''' <summary>
    ''' Check if the required string is an email address
    ''' </summary>
    ''' <param name="Address">Indicates the email address</param>
    ''' <param name="AllowMultipleAddresses">Allows the function to also check multiple email addresses</param>
    ''' <returns>true or false</returns>
    Public Function CheckEmailAddress(ByVal [Address] As String, ByVal AllowMultipleAddresses As Boolean) As Boolean
        ' The value returned by Replace is assigned back to Address, so the checks below use the
        ' replaced text.
        [Address] = [Address].Replace(StringTable.StringTable.GetMessageText(21468), StringTable.StringTable.GetMessageText(33868))

        If AllowMultipleAddresses Then
            ' Each piece is checked on its own. An empty piece, such as the one after a trailing
            ' ';', makes MailAddress throw, so the whole string fails.
            Dim Addresses As String() = [Address].Split(";"c)

            For I As Integer = 0 To Addresses.Length - 1
                Try
                    ' The MailAddress object is built only to test the format. Any exception it
                    ' throws, whether for null, empty or badly formed text, counts as an invalid
                    ' address.
                    Dim mm As New MailAddress([Addresses](I))
                Catch
                    Return False
                End Try
            Next

            Return True
        Else
            Try
                ' A single-address check does not split on ';', so text holding more than one
                ' address is passed to MailAddress as it stands.
                Dim mm As New MailAddress([Address])
            Catch
                Return False
            End Try

            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns a clGroups.clGroup associated with StaffCode in stfUse.  The group may be associated with a grup of any type.
    ''' </summary>
    ''' <param name="stfUse">The staff container to use.</param>
    ''' <param name="StaffCode">The person whose group is to be retrieved.</param>
    ''' <param name="payUse">Indicates the Pay Group to search.</param>
    ''' <returns>clGroups.clGroup or NULL.</returns>
    ''' <remarks>Use this function when returning the pay group within a container in which there 
    ''' are more than one staff with the same staff code.  If stfUse will only contain one staff per staff code, 
    ''' consider using the clGroups.clGroup returning overload of this function (below).</remarks>
    Public Function GetPayGroup(ByVal stfUse As clStaff, ByVal StaffCode As String, ByVal payUse As clGroups.clPayGroup) As clGroups.clGroup
        Dim idx As Integer = stfUse.IndexOf(StaffCode, True)
        ' A staff code that is not in stfUse gives Nothing, the same result as a code whose pay
        ' group has no match. Callers cannot tell these two cases apart.
        If idx = -1 Then Return Nothing

        Dim sPayGroup As String = stfUse(idx).PayGroup
        ' When payUse has no groups, mx is -1, the loop body never runs and Nothing is returned.
        Dim mx As Integer = payUse.Groups.Count - 1
        Dim x As Integer = 0
        Do While x <= mx
            ' The first group whose Name equals the staff member's PayGroup wins, and any later
            ' group with the same name is ignored. With VB string comparison a Nothing PayGroup
            ' equals "", so it would match a group with an empty name.
            If payUse.Groups(x).Name <> sPayGroup Then
                ' The index moves on only when the names differ. A match returns at once, so the
                ' loop always ends by return or by running past mx.
                x += 1
                Continue Do
            Else
                Return payUse.Groups(x)
            End If
        Loop

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a <see cref="ObsaTo.Core.Group">Group</see> associated with StaffCode in stfUse.  The group may be associated with a grup of any type.
    ''' </summary>
    ''' <param name="stfUse">The staff container to use.</param>
    ''' <param name="StaffCode">The person whose group is to be retrieved.</param>
    ''' <param name="payUse">Indicates the Pay Group to search.</param>
    ''' <returns><see cref="ObsaTo.Core.Group">Group</see> or NULL.</returns>
    Public Function GetPayGroup(ByVal stfUse As clStaff, ByVal StaffCode As String, ByVal payUse As ObsaTo.Core.PayGroup) As ObsaTo.Core.Group
        Dim idx As Integer = stfUse.IndexOf(StaffCode, True)

        If idx = -1 Then Return Nothing

        Dim sPayGroup As String = stfUse(idx).PayGroup
        Dim mx As Integer = payUse.Groups.Count - 1
        Dim x As Integer = 0
        Do While x <= mx
            If payUse.Groups(x).Name <> sPayGroup Then
                x += 1
                Continue Do
            Else
                Return payUse.Groups(x)
            End If
        Loop

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a clGroups.clGroup associated with StaffCode in stfUse.  The group may be associated with a grup of any type.
    ''' </summary>
    ''' <param name="stfUse">The staff collection to use.</param>
    ''' <param name="StaffCode">The person whose group is to be retrieved.</param>
    ''' <param name="payUse">Indicates the Pay Group to search.</param>
    ''' <returns>clGroups.clGroup or NULL.</returns>
    ''' <remarks>Use this function when returning the pay group within a list in which there 
    ''' are more than one staff with the same staff code.  If stfUse will only contain one staff per staff code, 
    ''' consider using the clGroups.clGroup returning overload of this function (below).</remarks>
    Public Function GetPayGroup(ByVal stfUse As ObsaTo.Core.StaffList, ByVal StaffCode As String, ByVal payUse As ObsaTo.Core.PayGroup) As ObsaTo.Core.Group
        Dim idx As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(stfUse, StaffCode, True)

        If idx = -1 Then Return Nothing

        Dim sPayGroup As String = stfUse.Items(idx).PayGroup
        Dim mx As Integer = payUse.Groups.Count - 1
        Dim x As Integer = 0
        Do While x <= mx
            If payUse.Groups(x).Name <> sPayGroup Then
                x += 1
                Continue Do
            Else
                Return payUse.Groups(x)
            End If
        Loop

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a <see cref="ObsaTo.Core.Group">Group</see> associated with StaffCode in stfUse. The group may be associated with a grup of any type.
    ''' </summary>
    ''' <param name="stfUse">The <see cref="ObsaTo.Core.StaffListWithStates">staff collection</see> to use.</param>
    ''' <param name="StaffCode">The person whose group is to be retrieved.</param>
    ''' <param name="payUse">Indicates the Pay Group to search.</param>
    ''' <returns><see cref="ObsaTo.Core.Group">Group</see> or Null.</returns>
    ''' <remarks>Use this function when returning the pay group within a list in which there 
    ''' are more than one staff with the same staff code.  If stfUse will only contain one staff per staff code, 
    ''' consider using the <see cref="ObsaTo.Core.Group">Group</see> returning overload of this function.</remarks>
    Public Function GetPayGroup(ByVal stfUse As ObsaTo.Core.StaffListWithStates, ByVal StaffCode As String, ByVal payUse As ObsaTo.Core.PayGroup) As ObsaTo.Core.Group
        Dim idx As Integer = modAPIStaffv2_0.IndexOf(stfUse, StaffCode, True)

        If idx = -1 Then Return Nothing

        Dim sPayGroup As String = stfUse.Items(idx).PayGroup
        Dim mx As Integer = payUse.Groups.Count - 1
        Dim x As Integer = 0
        Do While x <= mx
            If payUse.Groups(x).Name <> sPayGroup Then
                x += 1
                Continue Do
            Else
                Return payUse.Groups(x)
            End If
        Loop

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a clGroups.clGroup associated with StaffCode in stfUse.  The group may be associated with a grup of any type.
    ''' </summary>
    ''' <param name="stfUse">The staff collection to use.</param>
    ''' <param name="StaffCode">The person whose group is to be retrieved.</param>
    ''' <param name="payUse">Indicates the Pay Group to search.</param>
    ''' <returns>clGroups.clGroup or NULL.</returns>
    ''' <remarks>Use this overload when returing a group to a collection in which there are no multipes of a
    ''' StaffCode.  If the collection may contain multiples of the same StaffCode, use the clGroups.clGroup rather 
    ''' than the clGroups.clGroup returning overload of this function (above).</remarks>
    Public Function GetPayGroup(ByVal stfUse As ObsaTo.Core.StaffList, ByVal StaffCode As String, ByVal payUse As clGroups.clPayGroup) As clGroups.clGroup
        Dim idx As Integer = StaffUtilsv2_0.modAPIStaffv2_0.IndexOf(stfUse, StaffCode, True)

        If idx = -1 Then Return Nothing

        Dim sPayGroup As String = stfUse.Items(idx).PayGroup
        Dim mx As Integer = payUse.Groups.Count - 1
        Dim x As Integer = 0
        Do While x <= mx
            If payUse.Groups(x).Name <> sPayGroup Then
                x += 1
                Continue Do
            Else
                Return payUse.Groups(x)
            End If
        Loop

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a clGroups.clGroup associated with StaffCode in stfUse.  The group may be associated with a grup of any type.
    ''' </summary>
    ''' <param name="stfUse">The staff collection to use.</param>
    ''' <param name="StaffCode">The person whose group is to be retrieved.</param>
    ''' <param name="payUse">Indicates the Pay Group to search.</param>
    ''' <returns>clGroups.clGroup or NULL.</returns>
    ''' <remarks>Use this overload when returing a group to a collection in which there are no multipes of a
    ''' StaffCode.  If the collection may contain multiples of the same StaffCode, use the clGroups.clGroup rather 
    ''' than the clGroups.clGroup returning overload of this function (above).</remarks>
    Public Function GetPayGroup(ByVal stfUse As ObsaTo.Core.StaffListWithStates, ByVal StaffCode As String, ByVal payUse As clGroups.clPayGroup) As clGroups.clGroup
        Dim idx As Integer = modAPIStaffv2_0.IndexOf(stfUse, StaffCode, True)

        If idx = -1 Then Return Nothing

        Dim sPayGroup As String = stfUse.Items(idx).PayGroup
        Dim mx As Integer = payUse.Groups.Count - 1
        Dim x As Integer = 0
        Do While x <= mx
            If payUse.Groups(x).Name <> sPayGroup Then
                x += 1
                Continue Do
            Else
                Return payUse.Groups(x)
            End If
        Loop

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a clGroups.clGroup associated stfMember.  The group may be associated with a grup of any type.
    ''' </summary>
    ''' <param name="stfMember">The staff member whose group is to be retrieved.</param>
    ''' <param name="payUse">Indicates the Pay Group to search.</param>
    ''' <returns>clGroups.clGroup or NULL.</returns>
    ''' <remarks>Use this overload when returing a group to a collection in which there are no multipes of a
    ''' StaffCode.  If the collection may contain multiples of the same StaffCode, use the clGroups.clGroup rather 
    ''' than the clGroups.clGroup returning overload of this function (above).</remarks>
    Public Function GetPayGroup(ByVal stfMember As ObsaTo.Core.StaffListItem, ByVal payUse As clGroups.clPayGroup) As clGroups.clGroup
        Dim sPayGroup As String = stfMember.PayGroup
        Dim mx As Integer = payUse.Groups.Count - 1
        Dim x As Integer = 0
        Do While x <= mx
            If payUse.Groups(x).Name <> sPayGroup Then
                x += 1
                Continue Do
            Else
                Return payUse.Groups(x)
            End If
        Loop

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a clGroups.clGroup associated with StaffCode in stfUse.  The group may be associated with a grup of any type.
    ''' </summary>
    ''' <param name="StaffRec">The staff record whose group is to be retrieved.</param>
    ''' <param name="payUse">Indicates the Pay Group to search.</param>
    ''' <returns>clGroups.clGroup or NULL.</returns>
    ''' <remarks>Use this overload when returing a group to a collection in which there are no multipes of a
    ''' StaffCode.  If the collection may contain multiples of the same StaffCode, use the clGroups.clGroup rather 
    ''' than the clGroups.clGroup returning overload of this function (above).</remarks>
    Public Function GetPayGroup(ByVal StaffRec As clStaff.Entry, ByVal payUse As clGroups.clPayGroup) As clGroups.clGroup
        Dim sPayGroup As String = StaffRec.PayGroup
        Dim mx As Integer = payUse.Groups.Count - 1
        Dim x As Integer = 0
        Do While x <= mx
            If payUse.Groups(x).Name <> sPayGroup Then
                x += 1
                Continue Do
            Else
                Return payUse.Groups(x)
            End If
        Loop

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a clGroups.clGroup for stfUse(StaffIndex) found in payUse.  The group may be associated with a grup of any type.
    ''' </summary>
    ''' <param name="stfUse">The staff container to use.</param>
    ''' <param name="StaffIndex">The person whose group is to be retrieved.</param>
    ''' <param name="payUse">Indicates the Pay Group to search.</param>
    ''' <returns>clGroups.clGroup or NULL.</returns>
    Public Function GetPayGroup(ByVal stfUse As clStaff, ByVal StaffIndex As Integer, ByVal payUse As clGroups.clPayGroup) As clGroups.clGroup
        ' Only -1 is treated as "not found". Any other index is passed straight to the stfUse
        ' indexer.
        If StaffIndex <> -1 Then
            Dim sPayGroup As String = stfUse(StaffIndex).PayGroup
            Dim mx As Integer = payUse.Groups.Count - 1
            Dim x As Integer = 0
            Do While x <= mx
                If payUse.Groups(x).Name <> sPayGroup Then
                    x += 1
                    Continue Do
                Else
                    Return payUse.Groups(x)
                End If
            Loop
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the staff member's name based on the supplied parameters.
    ''' </summary>
    ''' <param name="stfUse">The staff container to be used.</param>
    ''' <param name="UseDisplayName">Use the staff member's display name vs. their full name if the display name is not blank.</param>
    ''' <param name="ShowSurnameLast">If True, returns the name with the surname last; otherwise with the surname first.</param>    
    ''' <param name="StaffCode">The staff code of the person whose name is returned.</param>
    ''' <param name="ForceSurnameLast">Default is False.  If False, returns the name based on the setting of ShowSurnameLast.
    ''' If True, returns the name with the surname last regardless of the setting of ShowSurnameLast.</param>    
    ''' <param name="ForceSurnameFirst">Default is False.  If False, returns the name based on the setting of ShowSurnameLast.
    ''' If True, returns the name with the surname firt regardless of the setting of ShowSurnameLast.</param>        
    ''' <param name="outExternallyPayrollCode">Receives the staff member's external payroll code.</param>    
    ''' <param name="IncludePayrollCode">Include the payroll code on the name.</param>
    ''' <returns>The staff member's name.</returns>    
    Public Function StaffName(ByVal stfUse As clStaff, ByVal UseDisplayName As Boolean, ByVal ShowSurnameLast As Boolean, ByVal StaffCode As String,
                                   Optional ForceSurnameLast As Boolean = False, Optional ForceSurnameFirst As Boolean = False,
                                   Optional ByRef outExternallyPayrollCode As String = "", Optional IncludePayrollCode As Boolean = False) As String

        Dim staffIndex As Integer = stfUse.IndexOf(StaffCode, True)
        Dim Retval As String
        Dim sX As String = ""

        ' Unknown staff codes are shown with the same LookupString(16318) prefix used for
        ' terminated entries. outExternallyPayrollCode is left as the caller passed it in this
        ' case.
        If staffIndex = -1 Then Return String.Concat(CStr(LookupString(16318)), StaffCode)

        ' The payroll code is set before the name is built, so the caller receives it whichever
        ' name format is chosen.
        outExternallyPayrollCode = stfUse(staffIndex).ExternalPayrollCode

        ' sX stays "" for active entries, so the Concat calls below add no prefix for them.
        If IsEntryTerminated(stfUse(staffIndex)) Then sX = CStr(LookupString(16318))

        ' ForceSurnameLast is tested first, so it wins when both force flags are True.
        If ForceSurnameLast Then
            Retval = String.Concat(sX, stfUse(staffIndex).FullName(False, UseDisplayName, IncludePayrollCode, False))
        ElseIf ForceSurnameFirst Then
            Retval = String.Concat(sX, stfUse(staffIndex).FullName(True, UseDisplayName, IncludePayrollCode, False))
        Else
            ' The first FullName argument means surname first, as the True passed for
            ' ForceSurnameFirst shows. That is why ShowSurnameLast is negated here.
            Retval = String.Concat(sX, stfUse(staffIndex).FullName(Not ShowSurnameLast, UseDisplayName, IncludePayrollCode, False))
        End If

        Return Retval
    End Function


End Module

End Namespace
