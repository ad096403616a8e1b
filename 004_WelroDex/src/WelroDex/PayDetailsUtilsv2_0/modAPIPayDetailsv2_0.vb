' Moves a site's pay details between the screens and the service object held in LochService, and
' converts them to and from the printing-side classes. Each public Read, Write and UpdatePayLevels
' builds a PayDetailsRequest and hands it, with one of the three private process functions, to
' _comodLockForm.DoProcess. It then turns the returned Succeeded, ErrorMessage and Messages into a
' Boolean, plus a message box in the form overloads or outError in the overloads that take the
' service object directly. The form overloads use _comodMain.BridaToAPIv2_0 as the service and
' _comodFiles.GarviDex for bureau settings, while the wrappers receive both as parameters. The
' Convert functions are field-by-field copies in each direction, so a To call followed by the
' matching From call puts the same values back.
Imports ObsaTo
Imports ObsaTo.Core

Imports WelroDex.MessageBox

Namespace WelroDex.PayDetailsUtilsv2_0
    Public Module modAPIPayDetailsv2_0

#Region " Process Routines "

        ''' <summary>
        ''' Runs inside DoProcess, so its signature has to fit the process delegate that DoProcess
        ''' accepts, which is why it takes UpdatePercentage. The new result's two PayDetails fields
        ''' and ErrorMessage are handed to GetPayDetails as its output slots, and Succeeded is that
        ''' call's return value. Nothing else from Params is used apart from SiteName.
        ''' </summary>
        Private Function GetPayDetailsProcess(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As PayDetailsRequest) As PayDetailsResult
            Dim oResult As PayDetailsResult
            oResult = New PayDetailsResult
            oResult.Succeeded = Params.LochService.GetPayDetails(Params.SiteName, oResult.OrigPayDetails, oResult.ChangedPayDetails, oResult.ErrorMessage)
            Return oResult
        End Function

        ''' <summary>
        ''' Save step: the original and changed PayDetails from Params go in, together with an audit
        ''' description from _comodMain. A fresh PayDetailsRequest comes back that carries only
        ''' Succeeded, Messages and ErrorMessage, so callers must not read input fields from the
        ''' returned object.
        ''' </summary>
        Private Function UpdatePayDetailsProcess(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As PayDetailsRequest) As PayDetailsRequest
            Dim oResult As PayDetailsRequest
            oResult = New PayDetailsRequest
            oResult.Succeeded = Params.LochService.UpdatePayDetails(_comodMain.GetAuditDescription(), Params.SiteName, Params.OrigPayDetails, Params.ChangedPayDetails, oResult.Messages, oResult.ErrorMessage)
            Return oResult
        End Function

        ''' <summary>
        ''' Chooses the service overload by whether Params.Qualifications is Nothing. The
        ''' UpdatePayLevels overloads without qualification arguments set it to Nothing, which
        ''' routes them to the shorter call with levels, auto-change rules and timing only.
        ''' Otherwise qualifications and the central-control flag are sent as well.
        ''' </summary>
        Private Function UpdatePayLevelsProcess(ByVal UpdatePercentage As _comodLockForm.delUpdatePercentage, ByVal Params As PayDetailsRequest) As PayDetailsRequest
            Dim oResult As PayDetailsRequest
            oResult = New PayDetailsRequest
            If (Params.Qualifications Is Nothing) Then
                oResult.Succeeded = Params.LochService.UpdatePayLevels(_comodMain.GetAuditDescription(), Params.SiteName, Params.SiteNames, Params.Levels, Params.LevelAutoChange, Params.WhenToChangeRates, oResult.Messages, oResult.ErrorMessage)
            Else
                oResult.Succeeded = Params.LochService.UpdatePayLevels(_comodMain.GetAuditDescription(), Params.SiteName, Params.SiteNames, Params.Levels, Params.LevelAutoChange, Params.WhenToChangeRates, Params.Qualifications, Params.QualsControlledByCentral, oResult.Messages, oResult.ErrorMessage)
            End If
            Return oResult
        End Function

#End Region

#Region " Conversion Functions "

        ''' <summary>
        ''' Builds the printing-side qualification list from PayDetails.Qualifications by walking
        ''' its keys by index and fetching each item by key. The key becomes both Name and
        ''' InternalCode. NotificationDays is copied only when NotifyDays is set, so an unset value
        ''' leaves clQualifications' default, while ShowNotification records whether it was set.
        ''' ConvertFromclQualification reverses this using Name as the key.
        ''' </summary>
        Public Function ConvertToclQualificationForPrinting(ByVal PayDetails As PayDetails) As clQualification
            Dim iCount As Integer
            Dim i As Integer

            ConvertToclQualificationForPrinting = New clQualification
            With ConvertToclQualificationForPrinting
                .CentralControl = PayDetails.QualsControlledByCentral
                Dim iKey As String
                Dim oQualification As clQualification.clQualifications
                ' Count - 1 is -1 for an empty collection, so the loop body never runs and the
                ' result holds only CentralControl.
                iCount = PayDetails.Qualifications.Count - 1
                For i = 0 To iCount
                    iKey = PayDetails.Qualifications.Keys(i)
                    oQualification = New clQualification.clQualifications
                    With oQualification
                        .Name = iKey
                        .InternalCode = iKey
                        Dim oQ As QualificationItem
                        oQ = PayDetails.Qualifications.Item(iKey)
                        If (oQ.NotifyDays.Set = True) Then
                            .NotificationDays = oQ.NotifyDays.Value
                        End If
                        .RequiresRenewal = oQ.RequiresRenewal
                        .ShowNotification = oQ.NotifyDays.Set
                    End With
                    ConvertToclQualificationForPrinting.Add(oQualification)
                Next
            End With
        End Function

        ''' <summary>
        ''' Writes a printing-side qualification list back into an existing PayDetails.
        ''' CentralControl is copied first. The Qualifications collection is then emptied, so the
        ''' resulting entries come only from the names in Qualification, each obtained through Item
        ''' with its Name as key and then filled in.
        ''' </summary>
        Public Sub ConvertFromclQualification(ByRef IntoPayDetails As PayDetails, ByVal Qualification As clQualification)
            Dim iCount As Integer
            Dim i As Integer

            With IntoPayDetails
                .QualsControlledByCentral = Qualification.CentralControl
                .Qualifications.Clear()
                iCount = Qualification.Count - 1
                For i = 0 To iCount
                    Dim oQ As QualificationItem
                    oQ = .Qualifications.Item(Qualification(i).Name)
                    oQ.RequiresRenewal = Qualification(i).RequiresRenewal
                    ' Set is written before Value so the flag always follows ShowNotification.
                    ' When ShowNotification is False, Value keeps whatever the fetched item
                    ' already held.
                    oQ.NotifyDays.Set = Qualification(i).ShowNotification
                    If (oQ.NotifyDays.Set = True) Then
                        oQ.NotifyDays.Value = Qualification(i).NotificationDays
                    End If
                Next
            End With
        End Sub

        ''' <summary>
        ''' Copies the pay-level auto-change rules in PayDetails.LevelAutoChange into
        ''' clQualifications for printing. Each key becomes Name and InternalCode, PayLevel is
        ''' copied, and every entry's MonthToChange and SetTo go into a new clQualificationEntry in
        ''' the original order.
        ''' </summary>
        Public Function ConvertToclQualificationsForPrinting(ByVal PayDetails As PayDetails) As clQualifications
            Dim iCount As Integer
            Dim i As Integer

            ConvertToclQualificationsForPrinting = New clQualifications
            With ConvertToclQualificationsForPrinting
                Dim iKey As String
                Dim oQualification As clQualifications.clQualification
                Dim oLevelAutoChangeItem As PayLevelAutoChangeItem
                iCount = PayDetails.LevelAutoChange.Count - 1
                For i = 0 To iCount
                    iKey = PayDetails.LevelAutoChange.Keys(i)
                    oQualification = New clQualifications.clQualification
                    With oQualification
                        .Name = iKey
                        .InternalCode = iKey
                        oLevelAutoChangeItem = PayDetails.LevelAutoChange(iKey)
                        .PayLevel = oLevelAutoChangeItem.PayLevel
                        ' Entries is created only when the new object does not already supply a
                        ' list; if it does, entries are appended to that list.
                        If (.Entries Is Nothing = True) Then
                            .Entries = New List(Of clQualifications.clQualification.clQualificationEntry)
                        End If
                        Dim oE As clQualifications.clQualification.clQualificationEntry
                        For j = 0 To oLevelAutoChangeItem.Entries.Count - 1
                            oE = New clQualifications.clQualification.clQualificationEntry
                            oE.MonthToChange = oLevelAutoChangeItem.Entries(j).MonthToChange
                            oE.SetTo = oLevelAutoChangeItem.Entries(j).SetTo
                            .Entries.Add(oE)
                        Next
                    End With
                    .Add(oQualification)
                Next
            End With
        End Function

        ''' <summary>
        ''' Reverse of ConvertToclQualificationsForPrinting. LevelAutoChange is cleared, then for
        ''' each printing rule an item is fetched by Name through Item, its entries are appended,
        ''' and PayLevel is set. Example: a rule with two entries (months 6 and 12) becomes one
        ''' LevelAutoChange item under that name holding those two entries in the same order, plus
        ''' the rule's PayLevel.
        ''' </summary>
        Public Sub ConvertFromclQualifications(ByRef IntoPayDetails As PayDetails, ByVal Qualifications As clQualifications)
            Dim iCount As Integer
            Dim i As Integer

            With IntoPayDetails
                .LevelAutoChange.Clear()
                iCount = Qualifications.Count - 1
                For i = 0 To iCount
                    Dim oLevelAutoChangeItem As PayLevelAutoChangeItem
                    oLevelAutoChangeItem = .LevelAutoChange.Item(Qualifications(i).Name)
                    Dim oEntry As PayLevelAutoChangeEntry
                    For j = 0 To Qualifications(i).Entries.Count - 1
                        oEntry = New PayLevelAutoChangeEntry
                        oEntry.MonthToChange = Qualifications(i).Entries(j).MonthToChange
                        oEntry.SetTo = Qualifications(i).Entries(j).SetTo
                        ' Appends rather than replaces, so any entries the fetched item already
                        ' carried stay in front of these.
                        oLevelAutoChangeItem.Entries.Add(oEntry)
                    Next
                    oLevelAutoChangeItem.PayLevel = Qualifications(i).PayLevel
                Next
            End With
        End Sub

        ''' <summary>
        ''' Flattens PayDetails.Levels into clPayLevels for printing. Each level key supplies Name,
        ''' Batch and PayGroup, and each item supplies IsAgeBased and its future and current
        ''' per-split rates. The PayDetails-wide WhenToChangeRates is stamped onto every level as
        ''' ActualRateChange, and ConvertFromclPayLevels reads it back from the first level only.
        ''' </summary>
        Public Function ConvertToclPayLevelsForPrinting(ByVal PayDetails As PayDetails) As clPayLevels
            Dim iCount As Integer
            Dim i As Integer

            ConvertToclPayLevelsForPrinting = New clPayLevels
            With ConvertToclPayLevelsForPrinting
                Dim iKey As PayLevelItemKey
                Dim oPayLevel As clPayLevels.clLevel
                Dim oLevelItem As PayLevelItem
                iCount = PayDetails.Levels.Count - 1
                For i = 0 To iCount
                    iKey = PayDetails.Levels.Keys(i)
                    oPayLevel = New clPayLevels.clLevel
                    With oPayLevel
                        oLevelItem = PayDetails.Levels.Item(iKey)
                        .ActualRateChange = PayDetails.WhenToChangeRates
                        .Batch = iKey.Batch
                        ' Future rates: one clSplit per split name, carrying both hourly rate
                        ' arrays, the split name, UseEmpRate and the mappings.
                        For k As Integer = 0 To oLevelItem.FutureRatesBySplit.Count - 1
                            Dim sSplit As String
                            Dim oSplit As PayLevelItemSplit
                            sSplit = oLevelItem.FutureRatesBySplit.Keys(k)
                            oSplit = oLevelItem.FutureRatesBySplit.Item(sSplit)
                            Dim oLevelSplit As clPayLevels.clSplit
                            oLevelSplit = New clPayLevels.clSplit
                            oLevelSplit.rawAgeBasedHourlyRates = oSplit.AgeBasedHrlyRate
                            oLevelSplit.rawAltBaseHourlyRates = oSplit.AltBaseHrlyRate
                            oLevelSplit.SplitName = sSplit
                            oLevelSplit.UseEmpRate = oSplit.UseEmpRate
                            ' Copies mapping slots 0 through 7, and a Nothing slot becomes an
                            ' empty string, so none of these slots on the printing side is
                            ' Nothing.
                            For m As Integer = 0 To 7
                                oLevelSplit.rawMappings(m) = If(oSplit.Mapping(m) Is Nothing, "", oSplit.Mapping(m))
                            Next
                            .FutureRatesByPaySplit.Add(oLevelSplit)
                        Next
                        .IsAgeBased = oLevelItem.IsAgeBased
                        .Name = iKey.Name
                        .PayGroup = iKey.PayGroup
                        'NOTE: THERE CAN BE CURRENT TIME RATES FOR EACH SPLIT :)
                        Dim oSplit2 As PayLevelItemSplit
                        ' Current rates are copied the same way as the future ones above, into
                        ' RatesByPaySplit, one clSplit per split.
                        For iSplits = 0 To oLevelItem.RatesBySplit.Count - 1
                            Dim sSplit As String
                            sSplit = oLevelItem.RatesBySplit.Keys(iSplits)
                            oSplit2 = oLevelItem.RatesBySplit.Item(sSplit)
                            Dim oLevelSplit As clPayLevels.clSplit
                            oLevelSplit = New clPayLevels.clSplit
                            oLevelSplit.rawAgeBasedHourlyRates = oSplit2.AgeBasedHrlyRate
                            oLevelSplit.rawAltBaseHourlyRates = oSplit2.AltBaseHrlyRate
                            oLevelSplit.SplitName = sSplit
                            oLevelSplit.UseEmpRate = oSplit2.UseEmpRate
                            For m As Integer = 0 To 7
                                oLevelSplit.rawMappings(m) = If(oSplit2.Mapping(m) Is Nothing, "", oSplit2.Mapping(m))
                            Next
                            .RatesByPaySplit.Add(oLevelSplit)
                        Next
                        ' The start date is copied even when FutureRatesStartDate is not set.
                        ' UseFutureRates carries the Set flag, so the From conversion can restore
                        ' both the date and the switch.
                        .StartDateForFutureRates = oLevelItem.FutureRatesStartDate.Value
                        .UseFutureRates = oLevelItem.FutureRatesStartDate.Set
                    End With
                    .Add(oPayLevel)
                Next
            End With
        End Function

        ''' <summary>
        ''' Rebuilds PayDetails.Levels from a clPayLevels list. After the collection is cleared,
        ''' each level's key is recreated from Name, Batch and PayGroup and its item is fetched
        ''' through Levels.Item. Rates are then written into splits fetched by SplitName from
        ''' FutureRatesBySplit and RatesBySplit.
        ''' </summary>
        Public Sub ConvertFromclPayLevels(ByRef IntoPayDetails As PayDetails, ByVal PayLevels As clPayLevels)
            Dim iCount As Integer
            Dim i As Integer

            With IntoPayDetails
                Dim oLevelKey As PayLevelItemKey
                Dim oLevelItem As PayLevelItem
                ' WhenToChangeRates is a single value for the whole PayDetails, so it is taken
                ' from level 0. Example: if three levels have different ActualRateChange values,
                ' all are saved with level 0's value. With zero levels the existing value is left
                ' unchanged.
                If (PayLevels.Count > 0) Then
                    .WhenToChangeRates = PayLevels(0).ActualRateChange
                End If
                .Levels.Clear()
                iCount = PayLevels.Count - 1
                For i = 0 To iCount
                    oLevelKey = New PayLevelItemKey
                    oLevelKey.Name = PayLevels(i).Name
                    oLevelKey.Batch = PayLevels(i).Batch
                    oLevelKey.PayGroup = PayLevels(i).PayGroup
                    ' Batch here comes from the printing object, which may already have been
                    ' blanked by Read.
                    oLevelItem = .Levels.Item(oLevelKey)
                    Dim oLevelSplit As PayLevelItemSplit
                    For j = 0 To PayLevels(i).FutureRatesByPaySplit.Count - 1
                        ' SplitName serves only as the lookup key; both rate arrays, the mappings
                        ' and UseEmpRate are what get written.
                        oLevelSplit = oLevelItem.FutureRatesBySplit.Item(PayLevels(i).FutureRatesByPaySplit(j).SplitName)
                        oLevelSplit.AgeBasedHrlyRate = PayLevels(i).FutureRatesByPaySplit(j).rawAgeBasedHourlyRates
                        oLevelSplit.AltBaseHrlyRate = PayLevels(i).FutureRatesByPaySplit(j).rawAltBaseHourlyRates
                        ' Nothing mappings are stored back as empty strings, matching the To
                        ' conversion, so a round trip leaves no Nothing in slots 0 to 7.
                        For m As Integer = 0 To 7
                            oLevelSplit.Mapping(m) = If(PayLevels(i).FutureRatesByPaySplit(j).rawMappings(m) Is Nothing, "", PayLevels(i).FutureRatesByPaySplit(j).rawMappings(m))
                        Next
                        oLevelSplit.UseEmpRate = PayLevels(i).FutureRatesByPaySplit(j).UseEmpRate
                    Next
                    ' Set and Value are both copied, so the date survives a round trip even while
                    ' future rates are switched off.
                    oLevelItem.FutureRatesStartDate.Set = PayLevels(i).UseFutureRates
                    oLevelItem.FutureRatesStartDate.Value = PayLevels(i).StartDateForFutureRates
                    oLevelItem.IsAgeBased = PayLevels(i).IsAgeBased
                    Dim oLevelSplit2 As PayLevelItemSplit
                    For j = 0 To PayLevels(i).RatesByPaySplit.Count - 1
                        oLevelSplit2 = oLevelItem.RatesBySplit.Item(PayLevels(i).RatesByPaySplit(j).SplitName)
                        oLevelSplit2.AgeBasedHrlyRate = PayLevels(i).RatesByPaySplit(j).rawAgeBasedHourlyRates
                        oLevelSplit2.AltBaseHrlyRate = PayLevels(i).RatesByPaySplit(j).rawAltBaseHourlyRates
                        For m As Integer = 0 To 7
                            oLevelSplit2.Mapping(m) = If(PayLevels(i).RatesByPaySplit(j).rawMappings(m) Is Nothing, "", PayLevels(i).RatesByPaySplit(j).rawMappings(m))
                        Next
                        oLevelSplit2.UseEmpRate = PayLevels(i).RatesByPaySplit(j).UseEmpRate
                    Next
                Next
            End With
        End Sub

#End Region

#Region " Read Functions "

        ''' <summary>
        ''' Fetches the original and editable PayDetails for SiteName through DoProcess on Form and
        ''' returns True when they are ready for editing. One particular error text, built from two
        ''' stored strings around SiteName, is treated as success with a new empty PayDetails to
        ''' edit, and outOrigPayDetails is then left as the caller passed it. Other failures show
        ''' ErrorMessage unless SuppressAllErrorMessages is True, and return False.
        ''' </summary>
        Public Function Read(ByVal Form As Form, _
                             ByVal SiteName As String, _
                             ByRef outOrigPayDetails As PayDetails, _
                             ByRef outPayDetailsToChange As PayDetails, _
                             Optional ByVal ReEnableControlsOnSuccess As Boolean = True, _
                             Optional ByVal SuppressAllErrorMessages As Boolean = False) As Boolean
            Dim oDo As PayDetailsRequest
            oDo = New PayDetailsRequest
            oDo.SiteName = SiteName
            oDo.LochService = _comodMain.BridaToAPIv2_0
            Dim oReturn As PayDetailsResult
            ' SuppressAllErrorMessages goes to DoProcess as well as guarding the message box
            ' below.
            oReturn = _comodLockForm.DoProcess(Form, AddressOf GetPayDetailsProcess, oDo, "", "", False, ReEnableControlsOnSuccess, SuppressAllErrorMessages)
            If (oReturn Is Nothing = False) Then
                If (oReturn.Succeeded = True) Then
                    outOrigPayDetails = oReturn.OrigPayDetails
                    outPayDetailsToChange = oReturn.ChangedPayDetails
                    ' For a centralised payroll bureau location, True is returned here, before the
                    ' loops below, so the Batch values on the level keys are kept as received.
                    If (_comodFiles.GarviDex.CentralisedPayrollBureau = True) AndAlso (_comodFiles.GarviDex.ThisLocationIsPayrollBureau = True) Then
                        Return True
                    End If
                Else
                    ' This compares the whole string, so any change to either stored text, or a
                    ' SiteName differing from what the service echoes, makes this case fall
                    ' through to the error message.
                    If (oReturn.ErrorMessage = WLStrings.Read(7308) & SiteName & WLStrings.Read(7064)) Then
                        outPayDetailsToChange = New PayDetails
                        Return True
                    End If
                    If (SuppressAllErrorMessages = False) Then
                        modMessageBox.Show(Form, oReturn.ErrorMessage, _
                                           My.Application.Info.AssemblyName)
                    End If
                    Return False
                End If
            Else
                Return False
            End If

            ' At every other location, each level key of both PayDetails whose Batch is not
            ' already empty has its Batch set to an empty string.
            For i As Integer = 0 To outOrigPayDetails.Levels.Count - 1
                Dim oKey As PayLevelItemKey
                oKey = outOrigPayDetails.Levels.Keys(i)
                If (oKey.Batch <> "") Then
                    oKey.Batch = ""
                End If
            Next
            For i As Integer = 0 To outPayDetailsToChange.Levels.Count - 1
                Dim oKey As PayLevelItemKey
                oKey = outPayDetailsToChange.Levels.Keys(i)
                If (oKey.Batch <> "") Then
                    oKey.Batch = ""
                End If
            Next

            Return True
        End Function

#End Region

#Region " Write Functions "

        ''' <summary>
        ''' Saves ChangedPayDetails against OrigPayDetails for SiteName. On success True is
        ''' returned, and any Messages from the service are joined into one message box. A failed
        ''' call shows ErrorMessage and returns False. If DoProcess returns Nothing, False comes
        ''' back without a message from here.
        ''' </summary>
        Public Function Write(ByVal Form As Form, _
                              ByVal SiteName As String, _
                              ByVal OrigPayDetails As PayDetails, _
                              ByVal ChangedPayDetails As PayDetails, _
                              Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
            Dim iCount As Integer
            Dim i As Integer
            Dim sErrorMessage As String

            Dim oDo As PayDetailsRequest
            oDo = New PayDetailsRequest
            oDo.SiteName = SiteName
            oDo.OrigPayDetails = OrigPayDetails
            oDo.ChangedPayDetails = ChangedPayDetails
            oDo.LochService = _comodMain.BridaToAPIv2_0

            Dim oReturn As PayDetailsRequest
            oReturn = _comodLockForm.DoProcess(Form, AddressOf UpdatePayDetailsProcess, oDo, "", "", False, ReEnableControlsOnSuccess, False)
            If (oReturn Is Nothing = False) Then
                If (oReturn.Succeeded = True) Then
                    If (oReturn.Messages.Count > 0) Then
                        sErrorMessage = ""
                        iCount = oReturn.Messages.Count - 1
                        For i = 0 To iCount
                            ' Joins the messages one per line, adding the separator only once
                            ' sErrorMessage is non-empty. For example, A, B, C gives A, CrLf, B,
                            ' CrLf, C with no leading break. An empty first message means no break
                            ' is added before the second.
                            sErrorMessage &= If((sErrorMessage = ""), "", vbCrLf) & oReturn.Messages(i)
                        Next
                        modMessageBox.Show(Form, sErrorMessage, _
                                           My.Application.Info.AssemblyName)
                    End If
                    Return True
                Else
                    ' Failure text is shown without exception; this overload offers no suppression
                    ' and passes False for it into DoProcess as well.
                    modMessageBox.Show(Form, oReturn.ErrorMessage, _
                                       My.Application.Info.AssemblyName)
                    Return False
                End If
            End If

            Return False
        End Function

#End Region

        ''' <summary>
        ''' Sends pay levels, auto-change rules and rate timing for SiteName and the SiteNames list,
        ''' without qualifications. Qualifications is set to Nothing, which makes
        ''' UpdatePayLevelsProcess call the service overload that takes none. Messages returned on
        ''' success are shown, but the result is still True.
        ''' </summary>
        Public Function UpdatePayLevels(ByVal Form As Form, _
                                        ByVal SiteName As String, _
                                        ByVal SiteNames As List(Of String), _
                                        ByVal Levels As APIDictionaryList(Of PayLevelItemKey, PayLevelItem), _
                                        ByVal LevelAutoChange As APIDictionaryList(Of String, PayLevelAutoChangeItem), _
                                        ByVal WhenToChangeRates As TimingOfRateChange, _
                                        Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
            Dim oDo As PayDetailsRequest
            oDo = New PayDetailsRequest
            oDo.SiteName = SiteName
            oDo.SiteNames = SiteNames
            oDo.Levels = Levels
            oDo.LevelAutoChange = LevelAutoChange
            oDo.WhenToChangeRates = WhenToChangeRates
            oDo.Qualifications = Nothing
            oDo.LochService = _comodMain.BridaToAPIv2_0

            Dim oReturn As PayDetailsRequest
            ' The same process function serves both level overloads; only the Qualifications field
            ' decides which service call runs.
            oReturn = _comodLockForm.DoProcess(Form, AddressOf UpdatePayLevelsProcess, oDo, "", "", False, ReEnableControlsOnSuccess, False)
            If (oReturn Is Nothing = False) Then
                If (oReturn.Succeeded = True) Then
                    If (oReturn.Messages.Count > 0) Then
                        Dim sErrorMessage As String

                        sErrorMessage = ""
                        For i As Integer = 0 To oReturn.Messages.Count - 1
                            sErrorMessage &= If((sErrorMessage = ""), "", vbCrLf) & oReturn.Messages(i)
                        Next
                        modMessageBox.Show(Form, sErrorMessage, _
                                           My.Application.Info.AssemblyName)
                    End If
                Else
                    modMessageBox.Show(Form, oReturn.ErrorMessage, _
                                       My.Application.Info.AssemblyName)
                    Return False
                End If
            Else
                Return False
            End If

            ' Reached only on success, whether or not the service returned messages.
            Return True
        End Function

        ''' <summary>
        ''' Same as the overload above but also sends qualifications and QualsControlledByCentral.
        ''' Passing Nothing for Qualifications here would route to the no-qualifications service
        ''' call and drop the central-control flag.
        ''' </summary>
        Public Function UpdatePayLevels(ByVal Form As Form, _
                                        ByVal SiteName As String, _
                                        ByVal SiteNames As List(Of String), _
                                        ByVal Levels As APIDictionaryList(Of PayLevelItemKey, PayLevelItem), _
                                        ByVal LevelAutoChange As APIDictionaryList(Of String, PayLevelAutoChangeItem), _
                                        ByVal WhenToChangeRates As TimingOfRateChange, _
                                        ByVal Qualifications As APIDictionaryList(Of String, QualificationItem), _
                                        ByVal QualsControlledByCentral As Boolean, _
                                        Optional ByVal ReEnableControlsOnSuccess As Boolean = True) As Boolean
            Dim oDo As PayDetailsRequest
            oDo = New PayDetailsRequest
            oDo.SiteName = SiteName
            oDo.SiteNames = SiteNames
            oDo.Levels = Levels
            oDo.LevelAutoChange = LevelAutoChange
            oDo.WhenToChangeRates = WhenToChangeRates
            oDo.Qualifications = Qualifications
            oDo.QualsControlledByCentral = QualsControlledByCentral
            oDo.LochService = _comodMain.BridaToAPIv2_0

            Dim oReturn As PayDetailsRequest
            oReturn = _comodLockForm.DoProcess(Form, AddressOf UpdatePayLevelsProcess, oDo, "", "", False, ReEnableControlsOnSuccess, False)
            If (oReturn Is Nothing = False) Then
                If (oReturn.Succeeded = True) Then
                    If (oReturn.Messages.Count > 0) Then
                        Dim sErrorMessage As String

                        sErrorMessage = ""
                        For i As Integer = 0 To oReturn.Messages.Count - 1
                            sErrorMessage &= If((sErrorMessage = ""), "", vbCrLf) & oReturn.Messages(i)
                        Next
                        modMessageBox.Show(Form, sErrorMessage, _
                                           My.Application.Info.AssemblyName)
                    End If
                Else
                    modMessageBox.Show(Form, oReturn.ErrorMessage, _
                                       My.Application.Info.AssemblyName)
                    Return False
                End If
            Else
                Return False
            End If

            Return True
        End Function

#Region " Webservice Wrappers "

        ''' <summary>
        ''' Wrapper with no form. WL and SiteGarviDex stand in for _comodMain and _comodFiles, and
        ''' errors go to outError instead of a message box.
        ''' </summary>
        Public Function Read(ByVal WL As ObsaTo.Core, _
                             ByVal SiteGarviDex As ObsaTo.Core.GarviDexSettings, _
                             ByVal SiteName As String, _
                             ByRef outOrigPayDetails As PayDetails, _
                             ByRef outPayDetailsToChange As PayDetails, _
                             ByRef outError As String) As Boolean
            ' Form-free Read: DoProcess gets Nothing as the form and True for re-enabling
            ' controls, WL is used directly as the service, and bureau settings come from
            ' SiteGarviDex. Failure text goes to outError instead of a message box, and the
            ' special error text and Batch blanking behave as in the form version.
            Dim oDo As PayDetailsRequest
            oDo = New PayDetailsRequest
            oDo.SiteName = SiteName
            oDo.LochService = WL
            Dim oReturn As PayDetailsResult
            oReturn = _comodLockForm.DoProcess(Nothing, AddressOf GetPayDetailsProcess, oDo, "", "", False, True, False)
            If (oReturn Is Nothing = False) Then
                If (oReturn.Succeeded = True) Then
                    outOrigPayDetails = oReturn.OrigPayDetails
                    outPayDetailsToChange = oReturn.ChangedPayDetails
                    If (SiteGarviDex.CentralisedPayrollBureau = True) AndAlso (SiteGarviDex.ThisLocationIsPayrollBureau = True) Then
                        Return True
                    End If
                Else
                    If (oReturn.ErrorMessage = WLStrings.Read(7308) & SiteName & WLStrings.Read(7064)) Then
                        outPayDetailsToChange = New PayDetails
                        Return True
                    End If
                    outError = oReturn.ErrorMessage
                    Return False
                End If
            Else
                ' outError is not written on this path, so it keeps whatever value the caller
                ' passed in.
                Return False
            End If

            ' Batch is blanked on both results here, as in the form version, and this step is
            ' skipped for a bureau location.
            For i As Integer = 0 To outOrigPayDetails.Levels.Count - 1
                Dim oKey As PayLevelItemKey
                oKey = outOrigPayDetails.Levels.Keys(i)
                If (oKey.Batch <> "") Then
                    oKey.Batch = ""
                End If
            Next
            For i As Integer = 0 To outPayDetailsToChange.Levels.Count - 1
                Dim oKey As PayLevelItemKey
                oKey = outPayDetailsToChange.Levels.Keys(i)
                If (oKey.Batch <> "") Then
                    oKey.Batch = ""
                End If
            Next

            Return True
        End Function

        ''' <summary>
        ''' Form-free Write with the same steps as the form version. Service messages on success are
        ''' joined into outError while True is still returned, so a non-empty outError does not by
        ''' itself mean failure.
        ''' </summary>
        Public Function Write(ByVal WL As ObsaTo.Core, _
                              ByVal SiteName As String, _
                              ByVal OrigPayDetails As PayDetails, _
                              ByVal ChangedPayDetails As PayDetails, _
                              ByRef outError As String) As Boolean
            Dim oDo As PayDetailsRequest
            oDo = New PayDetailsRequest
            oDo.SiteName = SiteName
            oDo.OrigPayDetails = OrigPayDetails
            oDo.ChangedPayDetails = ChangedPayDetails
            oDo.LochService = WL
            Dim oReturn As PayDetailsRequest
            oReturn = _comodLockForm.DoProcess(Nothing, AddressOf UpdatePayDetailsProcess, oDo, "", "", False, True, False)
            If (oReturn Is Nothing = False) Then
                If (oReturn.Succeeded = True) Then
                    If (oReturn.Messages.Count > 0) Then
                        Dim iCount As Integer
                        Dim i As Integer
                        Dim sErrorMessage As String

                        sErrorMessage = ""
                        iCount = oReturn.Messages.Count - 1
                        For i = 0 To iCount
                            sErrorMessage &= If((sErrorMessage = ""), "", vbCrLf) & oReturn.Messages(i)
                        Next
                        outError = sErrorMessage
                    End If
                    Return True
                Else
                    outError = oReturn.ErrorMessage
                    Return False
                End If
            End If

            ' Reached only when DoProcess returns Nothing; outError is left untouched.
            Return False
        End Function

        ''' <summary>
        ''' Form-free level update without qualifications. Qualifications is Nothing, so the shorter
        ''' service call is made. Messages on success land in outError with a True result, and
        ''' outError is unchanged when there are none.
        ''' </summary>
        Public Function UpdatePayLevels(ByVal WL As ObsaTo.Core, _
                                        ByVal SiteName As String, _
                                        ByVal SiteNames As List(Of String), _
                                        ByVal Levels As APIDictionaryList(Of PayLevelItemKey, PayLevelItem), _
                                        ByVal LevelAutoChange As APIDictionaryList(Of String, PayLevelAutoChangeItem), _
                                        ByVal WhenToChangeRates As TimingOfRateChange, _
                                        ByRef outError As String) As Boolean
            Dim oDo As PayDetailsRequest
            oDo = New PayDetailsRequest
            oDo.SiteName = SiteName
            oDo.SiteNames = SiteNames
            oDo.Levels = Levels
            oDo.LevelAutoChange = LevelAutoChange
            oDo.WhenToChangeRates = WhenToChangeRates
            oDo.Qualifications = Nothing
            oDo.LochService = WL
            Dim oReturn As PayDetailsRequest
            oReturn = _comodLockForm.DoProcess(Nothing, AddressOf UpdatePayLevelsProcess, oDo, "", "", False, True, False)
            If (oReturn Is Nothing = False) Then
                If (oReturn.Succeeded = True) Then
                    If (oReturn.Messages.Count > 0) Then
                        Dim sErrorMessage As String

                        sErrorMessage = ""
                        For i As Integer = 0 To oReturn.Messages.Count - 1
                            sErrorMessage &= If((sErrorMessage = ""), "", vbCrLf) & oReturn.Messages(i)
                        Next
                        outError = sErrorMessage
                    End If
                Else
                    outError = oReturn.ErrorMessage
                    Return False
                End If
            Else
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Form-free level update that also sends qualifications and the central-control flag;
        ''' result handling matches the overload above.
        ''' </summary>
        Public Function UpdatePayLevels(ByVal WL As ObsaTo.Core, _
                                        ByVal SiteName As String, _
                                        ByVal SiteNames As List(Of String), _
                                        ByVal Levels As APIDictionaryList(Of PayLevelItemKey, PayLevelItem), _
                                        ByVal LevelAutoChange As APIDictionaryList(Of String, PayLevelAutoChangeItem), _
                                        ByVal WhenToChangeRates As TimingOfRateChange, _
                                        ByVal Qualifications As APIDictionaryList(Of String, QualificationItem), _
                                        ByVal QualsControlledByCentral As Boolean, _
                                        ByRef outError As String) As Boolean
            Dim oDo As PayDetailsRequest
            oDo = New PayDetailsRequest
            oDo.SiteName = SiteName
            oDo.SiteNames = SiteNames
            oDo.Levels = Levels
            oDo.LevelAutoChange = LevelAutoChange
            oDo.WhenToChangeRates = WhenToChangeRates
            oDo.Qualifications = Qualifications
            oDo.QualsControlledByCentral = QualsControlledByCentral
            oDo.LochService = WL
            Dim oReturn As PayDetailsRequest
            oReturn = _comodLockForm.DoProcess(Nothing, AddressOf UpdatePayLevelsProcess, oDo, "", "", False, True, False)
            If (oReturn Is Nothing = False) Then
                If (oReturn.Succeeded = True) Then
                    If (oReturn.Messages.Count > 0) Then
                        Dim sErrorMessage As String

                        sErrorMessage = ""
                        For i As Integer = 0 To oReturn.Messages.Count - 1
                            sErrorMessage &= If((sErrorMessage = ""), "", vbCrLf) & oReturn.Messages(i)
                        Next
                        outError = sErrorMessage
                    End If
                Else
                    outError = oReturn.ErrorMessage
                    Return False
                End If
            Else
                Return False
            End If

            Return True
        End Function

#End Region

        ''' <summary>
        ''' Output of GetPayDetailsProcess: both PayDetails come from the service, Succeeded is its
        ''' return value and ErrorMessage holds its failure text.
        ''' </summary>
        Private Class PayDetailsResult
            Public OrigPayDetails As PayDetails
            Public ChangedPayDetails As PayDetails
            Public ErrorMessage As String
            Public Succeeded As Boolean
        End Class

        ''' <summary>
        ''' Carries inputs into the process functions and, as a new instance, their outputs back
        ''' out. Only the fields a caller sets are meaningful, and the rest keep their defaults; for
        ''' example, QualsControlledByCentral stays False when no qualifications are sent.
        ''' </summary>
        Private Class PayDetailsRequest
            Public SiteName As String
            ''' <summary>
            ''' Starts as an empty list, but every UpdatePayLevels caller overwrites it with its
            ''' SiteNames argument.
            ''' </summary>
            Public SiteNames As New List(Of String)
            Public Levels As APIDictionaryList(Of PayLevelItemKey, PayLevelItem)
            Public LevelAutoChange As APIDictionaryList(Of String, PayLevelAutoChangeItem)
            Public WhenToChangeRates As TimingOfRateChange
            Public Qualifications As APIDictionaryList(Of String, QualificationItem)
            Public QualsControlledByCentral As Boolean
            Public OrigPayDetails As PayDetails
            Public ChangedPayDetails As PayDetails
            Public ErrorMessage As String
            ''' <summary>
            ''' Created empty with each instance, so Messages.Count is 0 when the service adds
            ''' nothing and the joining loops are skipped.
            ''' </summary>
            Public Messages As New List(Of String)
            Public Succeeded As Boolean
            ''' <summary>
            ''' Set from _comodMain.BridaToAPIv2_0 in the form overloads and from the WL parameter
            ''' in the wrappers; every process function calls through it.
            ''' </summary>
            Public LochService As ObsaTo.Core
        End Class

    End Module
End Namespace
