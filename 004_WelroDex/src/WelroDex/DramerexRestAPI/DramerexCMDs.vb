' Defines the payloads for a combined site-settings request and its result, a restCommand that
' carries a command string in scrambled form, and blob-store calls that read, write and delete
' serialised objects through REST. Each blob function builds a cBlobStore for the key and sets its
' BlobAction. It then serialises the store to JSON, wraps that in a restCommand of type
' BlobStorage and passes it to RequestHelper.ExecuteRestCommand with the same arguments every
' time. The cBlobStore constructor fixes the key and expiry, and SetBlobValue and GetBlobValue
' move the payload to and from the blobU64 string. Failures inside the request are reported
' through the ByRef sOutError string.
Imports RemoteRequests
Imports WelroDex.SportalRestAPI.restAPIBlob
Imports ObsaTo

Namespace WelroDex.SportalRestAPI
    ''' <summary>
    ''' Holds the sections asked for by a restBridaToCombinedRequest. PubHols and LocHols share the
    ''' Core.PubHols type.
    ''' </summary>
    Public Class restBridaToCombinedResult
        Public SiteCode As String
        Public Garvidex As Core.GarviDexSettings
        Public PayDetails As Core.PayDetails
        Public UserSettings As Core.UserSettings
        Public PayGroups As Core.PayGroups
        Public PubHols As Core.PubHols
        Public LocHols As Core.PubHols
        Public Mappings As Core.Mappings

        Public Sub New()
        End Sub
    End Class
    ''' <summary>
    ''' Flags naming which sections to fetch for SiteCode; every flag starts False and SiteCode
    ''' empty, and the constructor overwrites all of them.
    ''' </summary>
    Public Class restBridaToCombinedRequest
        Public SiteCode As String = ""
        Public getGarvidex As Boolean = False
        Public getPayDetails As Boolean = False
        Public getUserSettings As Boolean = False
        Public getPayGroups As Boolean = False
        Public getPubHols As Boolean = False
        Public getLocHols As Boolean = False
        Public getMappings As Boolean = False

        ''' <summary>
        ''' Copies each argument onto the field of the same name; the fields are independent, so the
        ''' order of assignment has no effect.
        ''' </summary>
        Public Sub New(SiteCode As String, getGarvidex As Boolean, getPaydetails As Boolean, getusersettings As Boolean, getpaygroups As Boolean, getpubhols As Boolean, getlochols As Boolean, ByVal getMappings As Boolean)
            Me.getLocHols = getlochols
            Me.getGarvidex = getGarvidex
            Me.getPayDetails = getPaydetails
            Me.getUserSettings = getusersettings
            Me.getPayGroups = getpaygroups
            Me.getPubHols = getpubhols
            Me.getMappings = getMappings
            Me.SiteCode = SiteCode
        End Sub
    End Class
    Public Class restCommand
        Private moUtils As New Utils
        ''' <summary>
        ''' indicates the command type - a rest command must be Formatted (not a binary object) and contain a SiteCode -
        ''' so the binary shares commandtype
        ''' </summary>
        ''' <remarks></remarks>
        Public CommandType As restCMDType
        ''' <summary>
        ''' this is the command itself - where CommandType is formatted, this is what gets executed with the sitecode
        ''' where Commandtype is bin, this is the Storage Object Serialised
        ''' </summary>
        ''' <remarks></remarks>
        Public Command As String
        ''' <summary>
        ''' New command Handling makes commands much smaller and is the way of there future
        ''' </summary>
        ''' <remarks></remarks>
        Public UseNewCmdResponse As Boolean

        ''' <summary>
        ''' This is the generic rest command - change the WhatCmd parm to Change
        ''' </summary>
        ''' <param name="WhatCmd"></param>
        ''' <param name="CommandString"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal WhatCmd As restCMDType, ByVal CommandString As String)
            ' Set before the empty check, so UseNewCmdResponse is True on every instance this
            ' constructor builds, even one with no command.
            UseNewCmdResponse = True
            ' An empty CommandString leaves Command as Nothing and CommandType at its zero
            ' default, so ActualCommandString then works on Nothing.
            If CommandString = "" Then Return
            ' Command holds the output of ScrambleDataStr, not the caller's text;
            ' ActualCommandString passes it back through UnScrambleDataStr.
            Command = modSportal_SharedClasses.ScrambleDataStr(CommandString)
            CommandType = WhatCmd
        End Sub
        Public Function ActualCommandString() As String
            ActualCommandString = modSportal_SharedClasses.UnScrambleDataStr(Command)
        End Function
    End Class

    Public Module restAPIBlob
        ''' <summary>
        ''' Structure for compressing and storing object as a Binary temporary for read/write
        ''' </summary>
        ''' <remarks></remarks>
        <Serializable()>
        Public Class cBlobStore

#Region "Properties"
            ''' <summary>
            ''' Defaults to Read; each module function sets it before serialising, so the JSON
            ''' carries the intended action.
            ''' </summary>
            Public BlobAction As eCRUD = eCRUD.Read
            Public Enum eBlobKeyType
                By_GUID = 0
                By_UserRef = 1
            End Enum
            Public KeyedBY As eBlobKeyType = eBlobKeyType.By_GUID
            Public SiteCode As String = Global.StringTable.StringTable.GetMessageText(16318)
            Public blobStoreOBJID As String = ""
            ''' <summary>
            ''' Holds the key for both key types: a GUID for By_GUID, or the caller's reference for
            ''' By_UserRef.
            ''' </summary>
            Public blobStoreGUID As String = ""
            Public whenCreated As String = ""
            Public whenChanged As String = ""


            ''' <summary>
            ''' Filled by SetBlobValue and read by GetBlobValue; both use the same ObjectToFromB64
            ''' call, with a different second argument in each direction.
            ''' </summary>
            Public blobU64 As String = ""
            Public IsPermanent As Boolean = True
            Public NoDaysForExp As Integer = 90
            ''' <summary>
            ''' The constructor recomputes this, using this same message-text date when storage is
            ''' permanent.
            ''' </summary>
            Public ExpiryDate As Date = CDate(Global.StringTable.StringTable.GetMessageText(1020846))

#End Region
            Public Enum eCRUD
                Read = 0
                Write = 1
                Delete = 2
            End Enum
            Public Sub SetBlobValue(Item As Object)
                blobU64 = CStr((New Utils).ObjectToFromB64(Item, Global.StringTable.StringTable.GetMessageText(30740)))
            End Sub
            Public Function GetBlobValue() As Object
                GetBlobValue = (New Utils).ObjectToFromB64(blobU64, Global.StringTable.StringTable.GetMessageText(23586))

            End Function
            Public Sub New(SiteCode As String, KeyedBy As eBlobKeyType, StorageId As String, PermanentStorage As Boolean, Optional NoOfDaysToKeepIfNotPermanent As Integer = 90)
                Me.KeyedBY = KeyedBy
                ' By_UserRef needs a caller-supplied id, so an empty StorageId throws once only
                ' KeyedBY has been set.
                If KeyedBy = eBlobKeyType.By_UserRef Then
                    If StorageId = "" Then
                        Throw New Exception(Global.StringTable.StringTable.GetMessageText(1020872))
                    End If
                End If
                Me.SiteCode = SiteCode
                ' By_GUID accepts an empty StorageId and creates a fresh GUID. Any other StorageId
                ' is kept as the key.
                If KeyedBy = eBlobKeyType.By_GUID Then
                    If StorageId = "" Then
                        blobStoreGUID = Guid.NewGuid().ToString()
                    Else
                        blobStoreGUID = StorageId
                    End If
                End If
                If KeyedBy = eBlobKeyType.By_UserRef Then
                    blobStoreGUID = StorageId
                End If
                IsPermanent = PermanentStorage
                NoDaysForExp = NoOfDaysToKeepIfNotPermanent
                ' Example: PermanentStorage False with the default 90 gives ExpiryDate = Now plus
                ' 90 days. True uses the fixed message-text date, though NoDaysForExp still keeps
                ' the day count.
                If IsPermanent = True Then
                    ExpiryDate = CDate(Global.StringTable.StringTable.GetMessageText(1020846))
                Else
                    ExpiryDate = Now.AddDays(NoDaysForExp)
                End If

            End Sub
        End Class

        Public Function ReadBlob(ByVal SiteCode As String, ByVal HowToReference As cBlobStore.eBlobKeyType, ByVal GUID_or_UserRef As String, ByRef ActualBlob As Object, ByRef sOutError As String) As cBlobStore

            ' Built outside the Try, so a By_UserRef read with an empty reference throws to the
            ' caller instead of filling sOutError. The permanence argument is passed as False.
            Dim oBlobStore As New cBlobStore(SiteCode, HowToReference, GUID_or_UserRef, False)
            Dim moUtils As New Utils
            sOutError = ""
            oBlobStore.BlobAction = cBlobStore.eCRUD.Read
            Dim sJSON As String = JSONUtils.JSON_Serialise(oBlobStore)
            Dim oCMD As New restCommand(restCMDType.BlobStorage, sJSON)
            Try
                Dim oRet As Object = RequestHelper.ExecuteRestCommand(oCMD, "", "", 120)
                ' A response that is not a cBlobStore sets both ActualBlob and the return value to
                ' Nothing, and sOutError stays empty.
                If TypeOf oRet Is cBlobStore Then
                    oBlobStore = DirectCast(oRet, cBlobStore)
                Else
                    ActualBlob = Nothing
                    Return Nothing

                End If
                ' The returned store's blobU64 is decoded through GetBlobValue, so ActualBlob gets
                ' the object itself rather than the encoded string.
                ActualBlob = oBlobStore.GetBlobValue()
                Return oBlobStore
            Catch ex As Exception
                ' On an exception, ActualBlob keeps whatever value the caller passed in.
                sOutError = ex.Message
                Return Nothing
            End Try

        End Function
        ''' <summary>
        ''' Writes Blob and Returns the GUID
        ''' </summary>
        ''' <param name="SiteCode"></param>
        ''' <param name="GUID_or_UserRef"></param>
        ''' <param name="ActualBlob"></param>
        ''' <param name="sOutError"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function WriteBlob(ByVal SiteCode As String, ByVal HowToReference As cBlobStore.eBlobKeyType, ByRef GUID_or_UserRef As String, ByVal ActualBlob As Object, ByVal PermanentStorage As Boolean, ByVal RetentionDaysIfNotPermanent As Integer, ByRef sOutError As String) As Boolean
            Dim sJSON As String
            sOutError = ""
            ' An empty key is allowed only for By_GUID. A new GUID is made here and returned
            ' through the ByRef parameter, which is how the caller learns the key of a new blob.
            If GUID_or_UserRef = "" Then
                If HowToReference = cBlobStore.eBlobKeyType.By_UserRef Then
                    Throw New Exception(Global.StringTable.StringTable.GetMessageText(114306))
                Else
                    GUID_or_UserRef = Guid.NewGuid().ToString()
                End If
            End If
            ' GUID_or_UserRef is never empty by this point, so the constructor stores it as
            ' blobStoreGUID and does not generate a second GUID.
            Dim B As New cBlobStore(SiteCode, HowToReference, GUID_or_UserRef, PermanentStorage, RetentionDaysIfNotPermanent)
            B.BlobAction = cBlobStore.eCRUD.Write
            B.SetBlobValue((ActualBlob))
            B.KeyedBY = HowToReference
            sJSON = JSONUtils.JSON_Serialise(B)
            Dim oCmd = New restCommand(restCMDType.BlobStorage, sJSON)
            Try
                Dim response As Object = RequestHelper.ExecuteRestCommand(oCmd, "", "", 120)
                If TypeOf response Is String Then
                    sOutError = CStr(response)
                End If
            Catch ex As Exception
                sOutError = ex.Message
                Return False
            End Try

            ' Returns True unless the call throws; a String response is copied into sOutError, and
            ' an exception returns False with its message in sOutError.
            Return True
        End Function
        Public Function DeleteBlob(ByVal Sitecode As String, ByVal HowToReference As cBlobStore.eBlobKeyType, ByVal GUID_or_UserRef As String, ByRef sOutError As String) As Boolean
            Dim bRetVal As Boolean = False
            ' Constructed outside the Try, so the empty By_UserRef exception reaches the caller
            ' rather than sOutError.
            Dim oBlobStore As New cBlobStore(Sitecode, HowToReference, GUID_or_UserRef, False)
            sOutError = ""
            oBlobStore.BlobAction = cBlobStore.eCRUD.Delete
            Dim sJSON As String = JSONUtils.JSON_Serialise(oBlobStore)
            Dim oCMd As New restCommand(restCMDType.BlobStorage, sJSON)
            Try
                Dim sRes As Object = RequestHelper.ExecuteRestCommand(oCMd, "", "", 120)
                ' Success means only that ExecuteRestCommand did not throw; its returned value is
                ' not inspected.
                bRetVal = True
                If Debugger.IsAttached Then
                    Debugger.Break()
                End If
            Catch ex As Exception
                sOutError = ex.Message
            End Try
            Return bRetVal
        End Function

    End Module

End Namespace
