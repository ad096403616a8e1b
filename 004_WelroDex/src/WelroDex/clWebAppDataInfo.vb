Imports ObsaTo

Namespace WelroDex
Public Module _coModWebAppHelper


    ''' <summary>
    ''' Class containing SiteCode, site settings, etc
    ''' </summary>
    Public Class clWebAppDataInfo

        ''' <summary>
        ''' Not all of these might get transferred for every operation, especially "changeable" ones (such as Roster). Therefore, they are only loaded and returned if requested
        ''' </summary>
        Public Enum eIncludeOthers
            UserSettings
            StaffList
            Roster
            Timesheet
            ClockTimes
            Departments
            Roles
            PubHols
            LocHols
            PayDetails
            PayGroups
        End Enum

        ''' <summary>
        ''' Other data. Any objects added, each must be unique in the list, based on the key (this gets very messy if we allow multiples)
        ''' </summary>
        Default Public Property IncludeObject(ByVal ObjectID As eIncludeOthers) As Object
            Get
                ' Gives Nothing for any kind that was never set or not sent for this operation, so
                ' callers must check before casting.
                Return _otherData(ObjectID)
            End Get
            Set(ByVal value As Object)
                ' Stores the object in that kind's slot; a kind holds one object, never several.
                _otherData(ObjectID) = value
            End Set
        End Property

        ''' <summary>
        ''' Download from client can contain other data
        ''' </summary>
        Private _otherData As New clUnSortedList(Of eIncludeOthers, Object)

        Public Property WageLochAPIObject As Core

        ''' <summary>
        ''' The site settings
        ''' </summary>
        Public Property UseThisGarviDex As Core.GarviDexSettings

        ''' <summary>
        ''' The SiteCode
        ''' </summary>
        Public Property SiteCode As String

        ''' <summary>
        ''' Error messages added
        ''' </summary>
        Public Property ErrorMsgsList As New List(Of String)

        ''' <summary>
        ''' Constants for error messages
        ''' </summary>
        Public Structure errStrings

            ''' <summary>
            ''' Text for when the site's settings cannot be read.
            ''' </summary>
            Public Const NoGarviDex As String = "Could not read settings for the site"

        End Structure

        ''' <summary>
        ''' Send the most basic info needed, to get working with a site.
        ''' </summary>
        ''' <param name="SiteCode">The site code.</param>
        ''' <param name="Garvidex">Settings for the site.</param>
        ''' <param name="APIObject">The API object to use.</param>
        Public Sub New(SiteCode As String, Garvidex As Core.GarviDexSettings, APIObject As Core)

            ' The arguments are stored as given, without checks.
            Me.SiteCode = SiteCode
            Me.UseThisGarviDex = Garvidex
            Me.WageLochAPIObject = APIObject

            'Clear the other data list
            Me._otherData.Clear()

            'For each possible thing, add an entry
            For Each Item As eIncludeOthers In [Enum].GetValues(GetType(eIncludeOthers))
                ' Every kind gets a key up front, holding Nothing, so IncludeObject can be read or
                ' set for any kind without adding it first, and each kind keeps a single slot.
                Me._otherData.Add(Item, Nothing)
            Next

        End Sub

    End Class

End Module

End Namespace
