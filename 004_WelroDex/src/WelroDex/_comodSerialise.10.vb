Option Explicit On

Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports C1.C1Report
Imports C1.C1Zip
Imports BridaToAPI_sites = ObsaTo.Core

Namespace WelroDex
Partial Public Module _comodSerialise

    ''' <summary>
    ''' Takes one of three paths. The first is a single direct write, used when bureau mode is off,
    ''' when this location is not the bureau, or when OnlyWriteToCentral is set and the
    ''' central-qualifications flag is unchanged or there is no original. For example,
    ''' OnlyWriteToCentral True with the original flag False and the changed flag True falls through
    ''' to a bureau path. In every path, the printable copies are rebuilt from ChangedPayDetails at
    ''' the end.
    ''' </summary>
    Public Sub WritePayDetailsAPI2_0(ByVal Form As Form, ByVal SiteName As String, ByRef OrigPayDetails As BridaToAPI_sites.PayDetails, ByRef ChangedPayDetails As BridaToAPI_sites.PayDetails, ByVal ReEnableControlsOnSuccess As Boolean, Optional ByVal OnlyWriteToCentral As Boolean = False)

        Dim FirstSiteName As String
        Dim BatchName As String
        Dim SiteGroupsDic As SortedList(Of String, List(Of String))
        Dim SiteGroups As List(Of String)
        Dim SiteNames As List(Of String)
        Dim PayLevelKey As BridaToAPI_sites.PayLevelItemKey

        Dim SiteLevelsDic As BridaToAPI_sites.APIDictionaryList(Of BridaToAPI_sites.PayLevelItemKey, BridaToAPI_sites.PayLevelItem)

        'if not using payrollbureau then just write from here
        If _comodFiles.GarviDex.CentralisedPayrollBureau = False OrElse _comodFiles.GarviDex.ThisLocationIsPayrollBureau = False OrElse _
           (OnlyWriteToCentral = True AndAlso (OrigPayDetails Is Nothing OrElse OrigPayDetails.QualsControlledByCentral = ChangedPayDetails.QualsControlledByCentral)) Then

            PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.Write(Form, SiteName, OrigPayDetails, ChangedPayDetails, ReEnableControlsOnSuccess)

        ElseIf _comodFiles.GarviDex.UsePayGroupBatches = True Then

            ' A SortedList keyed by batch name, so the batches are processed in sorted key order.
            SiteGroupsDic = New SortedList(Of String, List(Of String))

            'group the sites by their pay group batch
            For SiteIdx As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
                With _comodFiles.GarviDex.Sites(SiteIdx)
                    ' Every site's batch gets a key, even when all its sites are excluded below;
                    ' that leaves an empty list, which the Count check further down skips.
                    If SiteGroupsDic.ContainsKey(.PayGroupBatch) = False Then
                        SiteGroupsDic.Add(.PayGroupBatch, New List(Of String))
                    End If

                    ' Only sites with no separate main-site payroll are included, and the Contains
                    ' test stops a site name from being added twice to the same batch.
                    If .SeparatePayrollForMainSite = "" Then
                        If SiteGroupsDic.Item(.PayGroupBatch).Contains(.SiteName) = False Then
                            SiteGroupsDic.Item(.PayGroupBatch).Add(.SiteName)
                        End If
                    End If
                End With
            Next

            For GroupIdx As Integer = 0 To SiteGroupsDic.Count - 1
                BatchName = SiteGroupsDic.Keys(GroupIdx)
                SiteGroups = SiteGroupsDic.Item(BatchName)

                ' A new level set is built for each batch, holding only the levels whose key Batch
                ' matches. For example, levels keyed to batches A, A and B give two entries when
                ' BatchName is A. Each level goes through BridatoAPIClone before it is stored.
                SiteLevelsDic = New BridaToAPI_sites.APIDictionaryList(Of BridaToAPI_sites.PayLevelItemKey, BridaToAPI_sites.PayLevelItem)
                For LevelIdx As Integer = 0 To ChangedPayDetails.Levels.Count - 1
                    PayLevelKey = ChangedPayDetails.Levels.Keys(LevelIdx)
                    If PayLevelKey.Batch = BatchName Then
                        SiteLevelsDic.Item(PayLevelKey) = BridatoAPIClone(Of BridaToAPI_sites.PayLevelItem)(ChangedPayDetails.Levels.Item(PayLevelKey))
                    End If
                Next

                ' The first site in the batch becomes the target and the remaining sites become
                ' the other-site list. For example, [S1, S2, S3] gives FirstSiteName S1 and others
                ' [S2, S3]. RemoveAt changes the list held in SiteGroupsDic, which is only used
                ' inside this method.
                If SiteGroups.Count > 0 Then
                    FirstSiteName = SiteGroups(0)
                    SiteGroups.RemoveAt(0)

                    ' The overload that takes qualifications is used when either the original or
                    ' the changed details mark qualifications as centrally controlled. So if the
                    ' flag goes from True to False, the qualifications are still sent, along with
                    ' the False flag.
                    If (OrigPayDetails IsNot Nothing AndAlso OrigPayDetails.QualsControlledByCentral = True) OrElse ChangedPayDetails.QualsControlledByCentral = True Then
                        PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.UpdatePayLevels(Form, FirstSiteName, SiteGroups, SiteLevelsDic, ChangedPayDetails.LevelAutoChange, ChangedPayDetails.WhenToChangeRates, ChangedPayDetails.Qualifications, ChangedPayDetails.QualsControlledByCentral, ReEnableControlsOnSuccess)
                    Else
                        PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.UpdatePayLevels(Form, FirstSiteName, SiteGroups, SiteLevelsDic, ChangedPayDetails.LevelAutoChange, ChangedPayDetails.WhenToChangeRates, ReEnableControlsOnSuccess)
                    End If
                End If
            Next

            'now write the full set to central
            If (OrigPayDetails IsNot Nothing AndAlso OrigPayDetails.QualsControlledByCentral = True) OrElse ChangedPayDetails.QualsControlledByCentral = True Then
                ' After the per-batch writes, the complete unfiltered level set is written to
                ' SiteName with an empty other-site list.
                PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.UpdatePayLevels(Form, SiteName, New List(Of String), ChangedPayDetails.Levels, ChangedPayDetails.LevelAutoChange, ChangedPayDetails.WhenToChangeRates, ChangedPayDetails.Qualifications, ChangedPayDetails.QualsControlledByCentral, ReEnableControlsOnSuccess)
            Else
                PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.UpdatePayLevels(Form, SiteName, New List(Of String), ChangedPayDetails.Levels, ChangedPayDetails.LevelAutoChange, ChangedPayDetails.WhenToChangeRates, ReEnableControlsOnSuccess)
            End If

        Else
            'just run once (this is for using payrollbureau but no batching)
            SiteNames = New List(Of String)

            ' Without batching, every included site is collected into one list and written in a
            ' single call, with SiteName as the target.
            For SiteIdx As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
                With _comodFiles.GarviDex.Sites(SiteIdx)
                    If .SeparatePayrollForMainSite = "" Then
                        SiteNames.Add(.SiteName)
                    End If
                End With
            Next

            ' The qualifications overload is chosen by the same rule as in the batched path.
            If (OrigPayDetails IsNot Nothing AndAlso OrigPayDetails.QualsControlledByCentral = True) OrElse ChangedPayDetails.QualsControlledByCentral = True Then
                PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.UpdatePayLevels(Form, SiteName, SiteNames, ChangedPayDetails.Levels, ChangedPayDetails.LevelAutoChange, ChangedPayDetails.WhenToChangeRates, ChangedPayDetails.Qualifications, ChangedPayDetails.QualsControlledByCentral, ReEnableControlsOnSuccess)
            Else
                PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.UpdatePayLevels(Form, SiteName, SiteNames, ChangedPayDetails.Levels, ChangedPayDetails.LevelAutoChange, ChangedPayDetails.WhenToChangeRates, ReEnableControlsOnSuccess)
            End If
        End If

        ' The printable copies are always rebuilt from ChangedPayDetails, whichever path ran,
        ' because the write calls above return no result to check.
        _comodFiles.PayLevels = CType(ConvertPayLevelsForPrinting(ChangedPayDetails), clPayLevels)
        _comodFiles.PayLevelAutoAdjust = CType(ConvertQualificationsForPrinting(ChangedPayDetails), clQualifications)
        _comodFiles.Qualification = PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.ConvertToclQualificationForPrinting(ChangedPayDetails)

    End Sub

    ''' <summary>
    ''' Reads the session user's pay details, passing Nothing as the original, and replaces
    ''' Qualification only when the read returns True; a failed read leaves the previous value in
    ''' place.
    ''' </summary>
    Public Function ReadQualifications(ByVal Form As Form, ByVal GetLock As Boolean, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional RefreshFromServer As Boolean = True) As Boolean

        If RefreshFromServer = True Then
            Dim PayDetails As BridaToAPI_sites.PayDetails

            PayDetails = Nothing

            ReadQualifications = PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.Read(Form, Cloud.Session.modSession.Username, Nothing, PayDetails, ReEnableControlsOnSuccess, False)
            If ReadQualifications = True Then
                Qualification = PayDetailsUtilsv2_0.modAPIPayDetailsv2_0.ConvertToclQualificationForPrinting(PayDetails)
            End If
        Else
            ReadQualifications = True
        End If

    End Function

    ''' <summary>
    ''' Fills both ByRef objects for the given area. The printable _comodFiles.PubHols is then
    ''' rebuilt from outPubHolsToChange, and this happens whatever the read returned.
    ''' </summary>
    Public Function ReadPubHolsAPI2_0(ByVal Form As Form, ByVal Area As String, ByRef outOrigPubHols As BridaToAPI_sites.PubHols, ByRef outPubHolsToChange As BridaToAPI_sites.PubHols, ByVal ReEnableControlsOnSuccess As Boolean) As Boolean

        ReadPubHolsAPI2_0 = PubHolsUtilsv2_0.modAPIPubHolsv2_0.Read(Form, Cloud.Session.modSession.Username, Area, outOrigPubHols, outPubHolsToChange, ReEnableControlsOnSuccess, False)

        _comodFiles.PubHols = PubHolsUtilsv2_0.modAPIPubHolsv2_0.ConvertToclPubHolsForPrinting(outPubHolsToChange)

    End Function

    ''' <summary>
    ''' Writes under the session user first and updates the printable copy. In bureau mode it then
    ''' repeats the change for each matching site.
    ''' </summary>
    Public Sub WritePubHolsAPI2_0(ByVal Form As Form, ByVal RefreshLocalCopies As Boolean, ByVal Area As String, ByRef OrigPubHols As BridaToAPI_sites.PubHols, ByRef ChangedPubHols As BridaToAPI_sites.PubHols, ByVal ReEnableControlsOnSuccess As Boolean)

        Dim APIWrite As BridaToAPI_sites.PubHols
        Dim SiteName As String
        Dim APIOrig As BridaToAPI_sites.PubHols
        Dim APIRead As BridaToAPI_sites.PubHols

        PubHolsUtilsv2_0.modAPIPubHolsv2_0.Write(Form, Cloud.Session.modSession.Username, Area, RefreshLocalCopies, OrigPubHols, ChangedPubHols, ReEnableControlsOnSuccess)

        _comodFiles.PubHols = PubHolsUtilsv2_0.modAPIPubHolsv2_0.ConvertToclPubHolsForPrinting(ChangedPubHols)

        If _comodFiles.GarviDex.CentralisedPayrollBureau = True AndAlso _comodFiles.GarviDex.ThisLocationIsPayrollBureau = True Then

            'pass the changes on to each site in this area
            APIWrite = Clone(Of BridaToAPI_sites.PubHols)(ChangedPubHols)

            ' The same APIWrite object is passed to every site write.
            For SiteIdx As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
                With _comodFiles.GarviDex.Sites(SiteIdx)
                    If .SeparatePayrollForMainSite = "" Then
                        ' An empty Area matches every site; otherwise only sites in that area are
                        ' updated.
                        If Area = "" OrElse Area = .Area Then
                            SiteName = .SiteName
                            APIOrig = New BridaToAPI_sites.PubHols
                            APIRead = New BridaToAPI_sites.PubHols

                            ' Each site's current holidays are read into APIOrig, so each write is
                            ' given that site's own original next to the shared changes. The
                            ' results of Read and Write are not checked, and RefreshLocalCopies is
                            ' passed as False for the site writes.
                            PubHolsUtilsv2_0.modAPIPubHolsv2_0.Read(Form, SiteName, Area, APIOrig, APIRead, True, False)
                            PubHolsUtilsv2_0.modAPIPubHolsv2_0.Write(Form, SiteName, Area, False, APIOrig, APIWrite, True)
                        End If
                    End If
                End With
            Next
        End If

    End Sub

    ''' <summary>
    ''' Local holidays use the same PubHols type as public holidays, so the public-holiday converter
    ''' builds the printable _comodFiles.LocHols. That conversion runs even if the read fails.
    ''' </summary>
    Public Function ReadLocHolsAPI2_0(ByVal Form As Form, ByRef outOrigLocHols As BridaToAPI_sites.PubHols, ByRef outLocHolsToChange As BridaToAPI_sites.PubHols, ByVal ReEnableControlsOnSuccess As Boolean) As Boolean

        ReadLocHolsAPI2_0 = LocHolsUtilsv2_0.modAPILocHolsv2_0.Read(Form, Cloud.Session.modSession.Username, outOrigLocHols, outLocHolsToChange, ReEnableControlsOnSuccess, False)

        _comodFiles.LocHols = PubHolsUtilsv2_0.modAPIPubHolsv2_0.ConvertToclPubHolsForPrinting(outLocHolsToChange)

    End Function

    ''' <summary>
    ''' Writes under the session user and then rebuilds _comodFiles.LocHols from ChangedLocHols.
    ''' There is no per-site repetition here, unlike for public holidays.
    ''' </summary>
    Public Sub WriteLocHolsAPI2_0(ByVal Form As Form, ByVal RefreshLocalCopies As Boolean, ByRef OrigLocHols As BridaToAPI_sites.PubHols, ByRef ChangedLocHols As BridaToAPI_sites.PubHols, ByVal ReEnableControlsOnSuccess As Boolean)

        LocHolsUtilsv2_0.modAPILocHolsv2_0.Write(Form, Cloud.Session.modSession.Username, RefreshLocalCopies, OrigLocHols, ChangedLocHols, ReEnableControlsOnSuccess)

        _comodFiles.LocHols = PubHolsUtilsv2_0.modAPIPubHolsv2_0.ConvertToclPubHolsForPrinting(ChangedLocHols)

    End Sub

    ''' <summary>
    ''' Reads with Nothing as the original and stores the converted result in the module field
    ''' PubHols. The conversion runs whatever Read returned.
    ''' </summary>
    Public Function ReadPubHols(ByVal Form As Form, ByVal Area As String, ByVal GetLock As Boolean, ByVal AllowOpenReadOnly As Boolean, ByRef outOpenedReadOnly As Boolean, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional RefreshFromServer As Boolean = True) As Boolean

        Dim LoadPubHols As BridaToAPI_sites.PubHols

        If RefreshFromServer = True Then
            LoadPubHols = Nothing

            ReadPubHols = PubHolsUtilsv2_0.modAPIPubHolsv2_0.Read(Form, Cloud.Session.modSession.Username, Area, Nothing, LoadPubHols, ReEnableControlsOnSuccess, False)

            PubHols = PubHolsUtilsv2_0.modAPIPubHolsv2_0.ConvertToclPubHolsForPrinting(LoadPubHols)
        Else
            ReadPubHols = True
        End If

    End Function


    ''' <summary>
    ''' Same read as the overload above, but the converted holidays are returned through
    ''' PublicHolidays and the module field is left untouched.
    ''' </summary>
    Public Function ReadPubHols(ByVal Form As Form, ByVal Area As String, ByVal GetLock As Boolean, ByVal AllowOpenReadOnly As Boolean, ByRef outOpenedReadOnly As Boolean, ByRef PublicHolidays As clPubHols, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional RefreshFromServer As Boolean = True) As Boolean

        Dim APILoadPubHols As BridaToAPI_sites.PubHols

        If RefreshFromServer = True Then
            APILoadPubHols = Nothing

            ReadPubHols = PubHolsUtilsv2_0.modAPIPubHolsv2_0.Read(Form, Cloud.Session.modSession.Username, Area, Nothing, APILoadPubHols, ReEnableControlsOnSuccess, False)

            PublicHolidays = PubHolsUtilsv2_0.modAPIPubHolsv2_0.ConvertToclPubHolsForPrinting(APILoadPubHols)
        Else
            ReadPubHols = True
        End If

    End Function

    ''' <summary>
    ''' Reads local holidays without an original and returns the converted result through
    ''' outLocHols. With RefreshFromServer False, outLocHols is not assigned.
    ''' </summary>
    Public Function ReadLocalPubHols(ByVal Form As Form, ByVal GetLock As Boolean, ByVal AllowOpenReadOnly As Boolean, ByRef outOpenedReadOnly As Boolean, ByRef outLocHols As clPubHols, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional RefreshFromServer As Boolean = True) As Boolean

        Dim LoadLocHols As BridaToAPI_sites.PubHols

        If RefreshFromServer = True Then
            LoadLocHols = Nothing

            ReadLocalPubHols = LocHolsUtilsv2_0.modAPILocHolsv2_0.Read(Form, Cloud.Session.modSession.Username, Nothing, LoadLocHols, ReEnableControlsOnSuccess, False)
            outLocHols = PubHolsUtilsv2_0.modAPIPubHolsv2_0.ConvertToclPubHolsForPrinting(LoadLocHols)
        Else
            ReadLocalPubHols = True
        End If

    End Function

    ''' <summary>
    ''' Same read as the overload above, but the result goes to the module field LocHols.
    ''' </summary>
    Public Function ReadLocalPubHols(ByVal Form As Form, ByVal GetLock As Boolean, ByVal AllowOpenReadOnly As Boolean, ByRef outOpenedReadOnly As Boolean, Optional ByVal ReEnableControlsOnSuccess As Boolean = True, Optional RefreshFromServer As Boolean = True) As Boolean

        If RefreshFromServer = True Then
            Dim LoadLocHols As BridaToAPI_sites.PubHols

            LoadLocHols = Nothing

            ReadLocalPubHols = LocHolsUtilsv2_0.modAPILocHolsv2_0.Read(Form, Cloud.Session.modSession.Username, Nothing, LoadLocHols, ReEnableControlsOnSuccess, False)
            LocHols = PubHolsUtilsv2_0.modAPIPubHolsv2_0.ConvertToclPubHolsForPrinting(LoadLocHols)
        Else
            ReadLocalPubHols = True
        End If

    End Function

End Module
End Namespace
